using Fi2NG.Model.Classes;
using System.Linq;
using System.Windows;
using System.Xml.Linq;

namespace Fi2NG.Model.Data
{
    /// <summary>
    /// Lists the &lt;plan&gt; records of a Fi2 location file and hands back the property, building
    /// and plan designations of the record picked; they stay null when nothing is picked.
    /// </summary>
    public partial class LocationData : Window
    {
        public string selected_prop;
        public string selected_building;
        public string selected_plane;

        public LocationData(Autodesk.Revit.DB.Document doc, string path, bool readOnly, int propertyIndex, int buildingIndex)
        {
            InitializeComponent();
            plans.IsReadOnly = readOnly;
            // Read as Fi2NG_Model.FillXmlPlans reads the file: <plan> elements under the root.
            plans.ItemsSource = XElement.Load(path).Elements("plan").Select(e => new XMLPlan
            {
                Fastighetsbeteckning = (string)e.Element("Fastighetsbeteckning"),
                Fastighetsbeskrivning = (string)e.Element("Fastighetsbeskrivning"),
                Fastighets_GUID = (string)e.Element("Fastighets_GUID"),
                Byggnadsbeteckning = (string)e.Element("Byggnadsbeteckning"),
                Byggnadsbeskrivning = (string)e.Element("Byggnadsbeskrivning"),
                Byggnads_GUID = (string)e.Element("Byggnads_GUID"),
                Planbeteckning = (string)e.Element("Planbeteckning"),
                Planbenämning = (string)e.Element("Planbenämning"),
                Plan_GUID = (string)e.Element("Plan_GUID")
            }).ToList();
        }

        private void Pick(object sender, RoutedEventArgs e)
        {
            if (plans.SelectedItem is XMLPlan plan)
            {
                selected_prop = plan.Fastighetsbeteckning;
                selected_building = plan.Byggnadsbeteckning;
                selected_plane = plan.Planbeteckning;
            }
            Close();
        }
    }
}
