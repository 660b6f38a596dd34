// Stand-in for the ColorPickerControls library's ColorPickerFullWithAlpha: four sliders (alpha,
// red, green, blue) over a swatch. SelectedColor is the colour chosen; InitialColor the one the
// picker was opened with (shown beside it, so the two can be compared).
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;

namespace ColorPickerControls.Pickers
{
    public class ColorPickerFullWithAlpha : UserControl
    {
        public static readonly DependencyProperty SelectedColorProperty = DependencyProperty.Register(
            "SelectedColor", typeof(Color), typeof(ColorPickerFullWithAlpha),
            new FrameworkPropertyMetadata(Colors.Black, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnSelectedColorChanged));

        public static readonly DependencyProperty InitialColorProperty = DependencyProperty.Register(
            "InitialColor", typeof(Color), typeof(ColorPickerFullWithAlpha),
            new FrameworkPropertyMetadata(Colors.Black, OnInitialColorChanged));

        private readonly Slider[] _sliders = new Slider[4];
        private readonly Border _selected = new Border { Width = 40, Height = 20, Margin = new Thickness(2) };
        private readonly Border _initial = new Border { Width = 40, Height = 20, Margin = new Thickness(2) };
        private bool _updating;

        public ColorPickerFullWithAlpha()
        {
            var panel = new StackPanel();
            string[] labels = { "A", "R", "G", "B" };
            for (int i = 0; i < 4; i++)
            {
                var row = new DockPanel();
                var label = new TextBlock { Text = labels[i], Width = 16 };
                DockPanel.SetDock(label, Dock.Left);
                row.Children.Add(label);
                _sliders[i] = new Slider { Minimum = 0, Maximum = 255, IsSnapToTickEnabled = true, TickFrequency = 1 };
                _sliders[i].ValueChanged += SliderValueChanged;
                row.Children.Add(_sliders[i]);
                panel.Children.Add(row);
            }
            var swatches = new StackPanel { Orientation = Orientation.Horizontal };
            swatches.Children.Add(_initial);
            swatches.Children.Add(_selected);
            panel.Children.Add(swatches);
            Content = panel;
            ShowSelected(SelectedColor);
            _initial.Background = new SolidColorBrush(InitialColor);
        }

        public Color SelectedColor
        {
            get { return (Color)GetValue(SelectedColorProperty); }
            set { SetValue(SelectedColorProperty, value); }
        }

        public Color InitialColor
        {
            get { return (Color)GetValue(InitialColorProperty); }
            set { SetValue(InitialColorProperty, value); }
        }

        private void SliderValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            if (_updating) return;
            SelectedColor = Color.FromArgb((byte)_sliders[0].Value, (byte)_sliders[1].Value, (byte)_sliders[2].Value, (byte)_sliders[3].Value);
        }

        private void ShowSelected(Color c)
        {
            _updating = true;
            _sliders[0].Value = c.A;
            _sliders[1].Value = c.R;
            _sliders[2].Value = c.G;
            _sliders[3].Value = c.B;
            _updating = false;
            _selected.Background = new SolidColorBrush(c);
        }

        private static void OnSelectedColorChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ((ColorPickerFullWithAlpha)d).ShowSelected((Color)e.NewValue);
        }

        private static void OnInitialColorChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ((ColorPickerFullWithAlpha)d)._initial.Background = new SolidColorBrush((Color)e.NewValue);
        }
    }
}
