namespace Fi2NG.Model.Classes
{
    /// <summary>
    /// Plan header fields for the XML file, named after the format's own elements. Only Plan_GUID
    /// is marked usable in v1.x; the other fields are marked not to be used there.
    /// </summary>
    public class XMLPlan
    {
        #region Property

        /// <summary>
        /// 9.1.2.5 Fastighetsbeteckning [Valfri] [ANVÄND EJ i v1.x]
        /// </summary>
        public string Fastighetsbeteckning { get; set; }

        /// <summary>
        /// 9.1.2.6 Fastighetsbescrivning [Valfri] [ANVÄND EJ i v1.x]
        /// </summary>
        public string Fastighetsbeskrivning { get; set; }

        /// <summary>
        /// 9.1.2.7 FastighetsGUID[Valfri] [ANVÄND EJ i v1.x]
        /// </summary>
        public string Fastighets_GUID { get; set; }

        /// <summary>
        /// 9.1.2.8 Byggnadsbeteckning [Valfri] [ANVÄND EJ i v1.x]
        /// </summary>
        public string Byggnadsbeteckning { get; set; }

        /// <summary>
        /// 9.1.2.9 Byggnadsbescrivning [Valfri] [ANVÄND EJ i v1.x]
        /// </summary>
        public string Byggnadsbeskrivning { get; set; }

        /// <summary>
        /// 9.1.2.10 ByggnadsGUID [Valfri] [ANVÄND EJ i v1.x]
        /// </summary>
        public string Byggnads_GUID { get; set; }

        /// <summary>
        /// 9.1.2.11 Planbeteckning [Valfri] [ANVÄND EJ i v1.x]
        /// </summary>
        public string Planbeteckning { get; set; }

        /// <summary>
        /// 9.1.2.12 Planbenämning [Valfri] [ANVÄND EJ i v1.x]
        /// </summary>
        public string Planbenämning { get; set; }

        /// <summary>
        /// 9.1.2.13 PlanGUID [Valfri]
        /// </summary>
        public string Plan_GUID { get; set; }
        #endregion
    }
}
