/*
 * Pairs a tag with a Revit parameter name, and only those two survive System.Text.Json
 * serialization, because the selection, value and type properties are marked JsonIgnore.
 */
using System.Text.Json.Serialization;
using Fi2NG.Model.Interface;

namespace Fi2NG.Model.Parameters
{
    public class StandardParameter:IParameter
    {
        [JsonIgnore]
        public bool Selected { get; set; }
        
        public string Tag { get; set; } = string.Empty;

        public string ParameterName { get; set; } = string.Empty;

        [JsonIgnore]
        public string Value{ get; set; }

        [JsonIgnore]
        public string ParameterType { get; set; } = string.Empty;

        /// <summary>
        /// The parameterless constructor lets deserialization create instances; Tag and
        /// ParameterName then start as empty strings rather than null.
        /// </summary>
        public StandardParameter()
        {
            
        }
        public StandardParameter(string tagName)
        {
            Tag = tagName;
        }
        
        public StandardParameter(string tagName, string parameterName)
        {
            Tag = tagName;
            ParameterName = parameterName;
        }

        public override string ToString()
        {
            return ParameterName;
        }
    }
}
