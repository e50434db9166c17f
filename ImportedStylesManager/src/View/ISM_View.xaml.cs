/*
 * The manager's WPF window, where Dispose simply closes it, so disposing the window closes it.
 */
using System;
using System.Windows;

namespace Imported_Styles_Manager.View
{
    public partial class ISM_View : Window, IDisposable
    {
        public ISM_View()
        {
            InitializeComponent();
        }
        public void Dispose()
        {
            base.Close();
        }
    }
}
