// Stand-in for the MaterialDesignThemes and MaterialDesignColors packages: the members the add-ins use.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace MaterialDesignThemes.Wpf
{
    public class Card : ContentControl { }

    public enum ColorZoneMode { Standard }

    public static class ColorZoneAssist
    {
        public static readonly DependencyProperty ModeProperty = DependencyProperty.RegisterAttached(
            "Mode", typeof(ColorZoneMode), typeof(ColorZoneAssist), new PropertyMetadata(ColorZoneMode.Standard));

        public static void SetMode(DependencyObject element, ColorZoneMode value) => element.SetValue(ModeProperty, value);
    }

    /// <summary>
    /// Only three icon kinds here, where the real PackIconKind has thousands.
    /// </summary>
    public enum PackIconKind { Error, CheckBold, FileCancelOutline }
}

namespace MaterialDesignColors
{
    public class Hue
    {
        public Hue(string name, Color color, Color foreground)
        {
            Name = name;
            Color = color;
            Foreground = foreground;
        }

        public string Name { get; }
        public Color Color { get; }
        public Color Foreground { get; }
    }
}
