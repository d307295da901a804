// Stand-in for the Extended WPF Toolkit, which no registry here serves: small working versions of
// the two controls that the XAML names, with the members that the project uses.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace Microsoft.Windows.Controls
{
    public enum WindowState
    {
        Closed,
        Open
    }

    /// <summary>
    /// A number between Minimum and Maximum, shown with a button to raise and one to lower it;
    /// the buttons take no keyboard focus, so keys go on to the window.
    /// </summary>
    public class NumericUpDown : ContentControl
    {
        public static readonly DependencyProperty MinimumProperty = DependencyProperty.Register(
            "Minimum", typeof(double), typeof(NumericUpDown), new PropertyMetadata(double.MinValue, OnRangeChanged));

        public static readonly DependencyProperty MaximumProperty = DependencyProperty.Register(
            "Maximum", typeof(double), typeof(NumericUpDown), new PropertyMetadata(double.MaxValue, OnRangeChanged));

        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register(
            "Value", typeof(double), typeof(NumericUpDown), new PropertyMetadata(0.0, OnValueChanged, CoerceValue));

        public static readonly RoutedEvent ValueChangedEvent = EventManager.RegisterRoutedEvent(
            "ValueChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<object>), typeof(NumericUpDown));

        /// <summary>
        /// The value sits in a TextBlock that cannot be typed into, and each click moves it by
        /// exactly 1, while the toolkit's NumericUpDown has an editable text box and an Increment
        /// property for the step.
        /// </summary>
        public NumericUpDown()
        {
            var text = new TextBlock { Margin = new Thickness(4, 0, 4, 0), VerticalAlignment = VerticalAlignment.Center };
            text.SetBinding(TextBlock.TextProperty, new System.Windows.Data.Binding("Value") { Source = this });
            var down = new RepeatButton { Content = "-", Focusable = false };
            down.Click += (s, e) => Value--;
            var up = new RepeatButton { Content = "+", Focusable = false };
            up.Click += (s, e) => Value++;
            var panel = new StackPanel { Orientation = Orientation.Horizontal };
            panel.Children.Add(down);
            panel.Children.Add(text);
            panel.Children.Add(up);
            Content = panel;
        }

        public double Minimum
        {
            get { return (double)GetValue(MinimumProperty); }
            set { SetValue(MinimumProperty, value); }
        }

        public double Maximum
        {
            get { return (double)GetValue(MaximumProperty); }
            set { SetValue(MaximumProperty, value); }
        }

        public double Value
        {
            get { return (double)GetValue(ValueProperty); }
            set { SetValue(ValueProperty, value); }
        }

        public event RoutedPropertyChangedEventHandler<object> ValueChanged
        {
            add { AddHandler(ValueChangedEvent, value); }
            remove { RemoveHandler(ValueChangedEvent, value); }
        }

        private static void OnRangeChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            d.CoerceValue(ValueProperty);
        }

        private static object CoerceValue(DependencyObject d, object value)
        {
            var upDown = (NumericUpDown)d;
            return System.Math.Max(upDown.Minimum, System.Math.Min(upDown.Maximum, (double)value));
        }

        private static void OnValueChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ((NumericUpDown)d).RaiseEvent(new RoutedPropertyChangedEventArgs<object>(e.OldValue, e.NewValue, ValueChangedEvent));
        }
    }

    /// <summary>
    /// A panel with a caption and a close button over its content, hidden until shown.
    /// </summary>
    public class ChildWindow : GroupBox
    {
        private readonly TextBlock caption = new TextBlock { FontWeight = FontWeights.Bold, VerticalAlignment = VerticalAlignment.Center };

        /// <summary>
        /// A GroupBox laid out in place and collapsed while closed, where the toolkit's ChildWindow
        /// floats over its parent and can be modal and dragged.
        /// </summary>
        public ChildWindow()
        {
            var close = new Button { Content = "X", Margin = new Thickness(10, 0, 0, 0) };
            close.Click += (s, e) => Close();
            var header = new DockPanel();
            DockPanel.SetDock(close, Dock.Right);
            header.Children.Add(close);
            header.Children.Add(caption);
            Header = header;
            Background = System.Windows.SystemColors.WindowBrush;
            HorizontalAlignment = HorizontalAlignment.Center;
            VerticalAlignment = VerticalAlignment.Center;
            Close();
        }

        public string Caption
        {
            get { return caption.Text; }
            set { caption.Text = value; }
        }

        public WindowState WindowState { get; private set; }

        public void Show()
        {
            WindowState = WindowState.Open;
            Visibility = Visibility.Visible;
        }

        public void Close()
        {
            WindowState = WindowState.Closed;
            Visibility = Visibility.Collapsed;
        }
    }
}
