// Stand-in for the WPF Toolkit's DatePicker (not served here): the framework's own DatePicker, which
// grew out of the toolkit's, under the toolkit's name (SelectedDate, SelectedDateChanged ...).
namespace Microsoft.Windows.Controls
{
    public class DatePicker : System.Windows.Controls.DatePicker
    {
    }
}
