using Fi2NG.Model.Classes;
using Fi2NG.Model.Interface;
using System.Text.Json.Serialization;

namespace Fi2NG.Model.Parameters
{
    /// <summary>
    /// Class to represent tag/parameter configuration
    /// </summary>
    public class StandardParameter : IParameter
    {
        /// <summary>
        /// Selection, type and value are runtime state only; the saved JSON holds just the tag and
        /// parameter name.
        /// </summary>
        [JsonIgnore]
        public bool Selected { get; set; }
        /// <summary>
        /// tag name to be created
        /// </summary>
        public string Tag { get; set; } = string.Empty;
        /// <summary>
        /// Parameter name to be assigned
        /// </summary>
        public string ParameterName { get; set; } = string.Empty;
        /// <summary>
        /// Accepted datatype of result of formula to be assigned to the parameter
        /// </summary>
        [JsonIgnore]
        public string ParameterType { get; set; } = string.Empty;
        /// <summary>
        /// Represents the tag value in forge format
        /// </summary>
        [JsonIgnore]
        public string? Value { get; set; }

        /// <summary>
        /// A parameterless constructor is kept so System.Text.Json can create instances when
        /// reading saved mappings.
        /// </summary>
        public StandardParameter()
        {

        }
        /// <summary>
        /// ParameterName stays empty here until it is assigned later.
        /// </summary>
        public StandardParameter(string tagName) {
            Tag = tagName;
            
        }
        public StandardParameter(string tagName, string parameterName)
        {
            Tag = tagName;
            ParameterName = parameterName;
        }
        public override string ToString()
        {
            // Shows the parameter name in lists; an unassigned mapping displays as empty text,
            // never null.
            return ParameterName;
        }
    }
}
