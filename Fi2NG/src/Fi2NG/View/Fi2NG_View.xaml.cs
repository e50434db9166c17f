/*
 * Code-behind for the main WPF window, driving the column visibility of the roomgrid DataGrid from
 * four event handlers. One pair shows or hides the area-related columns and the other pair does
 * the same for the Property, Building and Plane columns. Columns are found by exact,
 * case-sensitive header text. Dispose closes the window, so a using block ends with the window
 * closed.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace Fi2NG.View
{
    public partial class Fi2NG_View : Window, IDisposable
    {
        public Fi2NG_View()
        {
            InitializeComponent();
        }

        public void Dispose()
        {
            this.Close();
        }

        /// <summary>
        /// A column whose header is not a string yields null from the as cast and never matches, so
        /// it is left as it is.
        /// </summary>
        private void ShowAreas(object sender, RoutedEventArgs e)
        {
            foreach (DataGridColumn dgColumn in roomgrid.Columns)
            {
                string? headerString = dgColumn.Header as string;
                if (headerString == "BRA" || headerString == "NTA" || headerString == "BTA" || headerString == "ATemp" ||
                    headerString == "ZoneArea" || headerString == "Phase" || headerString == "Previews")
                {
                    dgColumn.Visibility = System.Windows.Visibility.Visible;
                }
            }
        }

        private void HideAreas(object sender, RoutedEventArgs e)
        {
            foreach (DataGridColumn dgColumn in roomgrid.Columns)
            {
                string? headerString = dgColumn.Header as string;
                if (headerString == "BRA" || headerString == "NTA" || headerString == "BTA" || headerString == "ATemp" ||
                    headerString == "ZoneArea" || headerString == "Phase" || headerString == "Previews")
                {
                    // Collapsed, unlike Hidden, also frees the column's layout space in the grid.
                    dgColumn.Visibility = System.Windows.Visibility.Collapsed;
                }
            }
        }

        private void ShowXML(object sender, RoutedEventArgs e)
        {
            foreach (DataGridColumn dgColumn in roomgrid.Columns)
            {
                string? headerString = dgColumn.Header as string;

                // Header matching is exact: renaming a column's header in XAML (for example to
                // "Plan") removes it from this toggle.
                if (headerString == "Property" || headerString == "Building" || headerString == "Plane")
                {
                    dgColumn.Visibility = System.Windows.Visibility.Visible;
                }
            }
        }

        private void HideXML(object sender, RoutedEventArgs e)
        {
            foreach (DataGridColumn dgColumn in roomgrid.Columns)
            {
                string? headerString = dgColumn.Header as string;

                if (headerString == "Property" || headerString == "Building" || headerString == "Plane")
                {
                    dgColumn.Visibility = System.Windows.Visibility.Collapsed;
                }
            }
        }
    }
}
