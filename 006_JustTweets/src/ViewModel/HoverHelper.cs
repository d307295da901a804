/*
 * Swaps a TextBlock's colours for hover highlighting and restores them when the mouse leaves.
 */
using System.Windows.Controls;
using System.Windows.Media;

namespace JustTweets.ViewModel {
	public static class HoverHelper {
		public static SolidColorBrush MouseOverBrushBg = new SolidColorBrush(Color.FromArgb(100, 0, 0, 0)), 
			MouseOverBrushFg = new SolidColorBrush(Color.FromArgb(255, 255, 255, 255));

		public static void MouseOver(TextBlock tb) {
			// The old background is kept in Tag for MouseNotOver. That method falls back to
			// Transparent when Tag holds no Brush, and it always resets the foreground to black.
			tb.Tag = tb.Background;
			tb.Background = MouseOverBrushBg;
			tb.Foreground = MouseOverBrushFg;
		}

		public static void MouseNotOver(TextBlock tb) {
			var oldBrush = tb.Tag as Brush;
			tb.Background = oldBrush ?? Brushes.Transparent;
			tb.Foreground = Brushes.Black;
		}
	}
}
