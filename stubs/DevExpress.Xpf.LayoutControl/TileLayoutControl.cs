// Stand-in for DevExpress's TileLayoutControl (not served here): a plain WPF control that lays its
// tiles out left to right in rows (a WrapPanel), inside its Padding.
using System.Windows;
using System.Windows.Controls;

namespace DevExpress.Xpf.LayoutControl
{
    public class TileLayoutControl : ItemsControl
    {
        static TileLayoutControl()
        {
            ItemsPanelProperty.OverrideMetadata(typeof(TileLayoutControl),
                new FrameworkPropertyMetadata(new ItemsPanelTemplate(new FrameworkElementFactory(typeof(WrapPanel)))));
        }
    }
}
