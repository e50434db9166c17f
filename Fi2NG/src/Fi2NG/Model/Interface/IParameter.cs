/*
 * Contract for a selectable parameter entry with a tag and name.
 */
namespace Fi2NG.Model.Interface
{
    public interface IParameter
    {
        bool Selected { get; set; }
        string Tag { get; set; }
        string ParameterName { get; set; }
    }

}
