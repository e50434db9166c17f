/*
 * A plain data holder for nine strings: designation, name and GUID for each of three levels
 * (Fastighet, Byggnad, Plan). A new instance is built either blank or from all nine values.
 */
namespace Fi2NG
{
    public class CQParameterDetails
    {
        public string Fastighetsbeteckning { get; set; }
        public string Fastighetsbenämning { get; set; }
        public string Fastighets_GUID { get; set; }
        public string Byggnadsbeteckning { get; set; }
        public string Byggnadsbenämning { get; set; }
        public string Byggnads_GUID { get; set; }
        public string Planbeteckning { get; set; }
        public string Planbenämning { get; set; }
        public string Plan_GUID { get; set; }

        /// <summary>
        /// Every property starts as string.Empty rather than null, so callers can compare or
        /// concatenate without null checks.
        /// </summary>
        public CQParameterDetails()
        {
            Fastighetsbeteckning = string.Empty;
            Fastighetsbenämning = string.Empty;
            Fastighets_GUID = string.Empty;
            Byggnadsbeteckning = string.Empty;
            Byggnadsbenämning = string.Empty;
            Byggnads_GUID = string.Empty;
            Planbeteckning = string.Empty;
            Planbenämning = string.Empty;
            Plan_GUID = string.Empty;
        }

        /// <summary>
        /// Arguments are stored exactly as given, and the order is positional: designation, name
        /// and GUID for each level in turn. A null argument stays null, unlike with the
        /// parameterless constructor.
        /// </summary>
        public CQParameterDetails(string fastighetsbeteckning, string fastighetsbenämning, string fastighets_GUID, string byggnadsbeteckning, string byggnadsbenämning, string byggnads_GUID, string planbeteckning, string planbenämning, string plan_GUID)
        {
            Fastighetsbeteckning = fastighetsbeteckning;
            Fastighetsbenämning = fastighetsbenämning;
            Fastighets_GUID = fastighets_GUID;
            Byggnadsbeteckning = byggnadsbeteckning;
            Byggnadsbenämning = byggnadsbenämning;
            Byggnads_GUID = byggnads_GUID;
            Planbeteckning = planbeteckning;
            Planbenämning = planbenämning;
            Plan_GUID = plan_GUID;
        }
    }
}
