/*
 * Holds a parameter name and tag, the two properties Fi2Parameter serializes.
 */
namespace Fi2NG.Model.Classes
{
    public class ParameterConfiguration
    {
        public string ParameterName { get; set; }
        public string Tag { get; set; }
    }
}
