using System;
using System.Windows;

namespace Fi2NG.View
{
    public partial class Fi2NG_Configuration_View : Window, IDisposable
    {
        public Fi2NG_Configuration_View()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Disposing closes the window, which ends ShowDialog.
        /// </summary>
        public void Dispose()
        {
            this.Close();
        }
    }
}
