using System.Runtime.CompilerServices;

// The tests reach the internal models (configuration, export selection) and the settings.
[assembly: InternalsVisibleTo("AddIns.Tests")]
