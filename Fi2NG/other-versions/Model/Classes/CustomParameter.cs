/*
 * Holds a parameter name paired with a string value.
 */
using Fi2NG.Model.Interfaces;

namespace Fi2NG.Model.Classes
{
    public class CustomParameter
    {
        public string ParameterName { get; set; }
        public string Value { get; set; }
    }
}
