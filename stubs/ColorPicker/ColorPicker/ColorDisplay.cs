// Stand-in for the ColorPicker library's ColorDisplay: a swatch that shows its Color.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace ColorPicker
{
    public class ColorDisplay : Border
    {
        public static readonly DependencyProperty ColorProperty = DependencyProperty.Register(
            "Color", typeof(Color), typeof(ColorDisplay),
            new FrameworkPropertyMetadata(Colors.Transparent, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnColorChanged));

        public ColorDisplay()
        {
            BorderBrush = Brushes.Gray;
            BorderThickness = new Thickness(1);
            Background = new SolidColorBrush(Color);
        }

        public Color Color
        {
            get { return (Color)GetValue(ColorProperty); }
            set { SetValue(ColorProperty, value); }
        }

        private static void OnColorChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ((ColorDisplay)d).Background = new SolidColorBrush((Color)e.NewValue);
        }
    }
}
