namespace Fi2NG.Model
{
    partial class Fi2NG_ExportSelection_Model
    {
        /// <summary>
        /// Shows which orientation the export will use.
        /// </summary>
        public void update_rotation()
        {
            if (orientation_byregionview) { xmlrotation = "By Region View"; }
            else if (orientation_projectnorth) { xmlrotation = "Project North"; }
            else { xmlrotation = "Internal"; }
            RaisePropertyChanged("XMLRotation");
        }
    }
}
