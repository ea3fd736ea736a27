// Stand-in for DEControls (not to be had): plain WPF dashboard controls built in code. Charts are shown
// as lists of their points; clicking a point, an appointment or a completed activity raises the control's
// event, as the dashboard expects.
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using DEControls.Classes;
using DEControls.ViewModels;

namespace DEControls.Controls
{
    /// <summary>A dashboard tile: title and hours on top, then the chart its view model (DataContext) holds.</summary>
    public class ActivityDetailControl : UserControl
    {
        public static readonly DependencyProperty TitleProperty =
            DependencyProperty.Register(nameof(Title), typeof(string), typeof(ActivityDetailControl), new PropertyMetadata(string.Empty));

        public ActivityDetailControl()
        {
            var header = new DockPanel();
            var hours = new TextBlock();
            hours.SetBinding(TextBlock.TextProperty, new Binding(nameof(ActivityDetailControlViewModel.HoursDisplay)));
            DockPanel.SetDock(hours, Dock.Right);
            var title = new TextBlock { FontWeight = FontWeights.Bold };
            title.SetBinding(TextBlock.TextProperty, new Binding(nameof(Title)) { Source = this });
            header.Children.Add(hours);
            header.Children.Add(title);
            var empty = new TextBlock { Text = "No data" };
            empty.SetBinding(VisibilityProperty, new Binding(nameof(ActivityDetailControlViewModel.IsEmpty)) { Converter = new BooleanToVisibilityConverter() });
            var chart = new ContentControl();
            chart.SetBinding(ContentProperty, new Binding(nameof(ActivityDetailControlViewModel.Control)));
            var body = new DockPanel();
            DockPanel.SetDock(header, Dock.Top);
            DockPanel.SetDock(empty, Dock.Top);
            body.Children.Add(header);
            body.Children.Add(empty);
            body.Children.Add(chart);
            Content = body;
        }

        public string Title
        {
            get { return (string)GetValue(TitleProperty); }
            set { SetValue(TitleProperty, value); }
        }

        /// <summary>Closes the tile's detail popup; this stand-in opens none.</summary>
        public void closePopup()
        {
        }
    }

    /// <summary>Base of the controls that rebuild their content from a view model that reports its changes.</summary>
    public abstract class ViewModelControl : UserControl
    {
        protected ViewModelControl()
        {
            DataContextChanged += (s, e) =>
            {
                if (e.OldValue is INotifyPropertyChanged oldVm) oldVm.PropertyChanged -= OnViewModelChanged;
                if (e.NewValue is INotifyPropertyChanged newVm) newVm.PropertyChanged += OnViewModelChanged;
                Rebuild();
            };
        }

        protected virtual void OnViewModelChanged(object sender, PropertyChangedEventArgs e)
        {
            Dispatcher.Invoke(new Action(Rebuild));
        }

        protected abstract void Rebuild();
    }

    /// <summary>The schedule tile: the date shown, the days of this week and that date's appointments.</summary>
    public class AppointmentControl : ViewModelControl
    {
        public event EventHandler<DateTime> DateChanged;
        public event EventHandler<int> EventClicked;

        protected override void Rebuild()
        {
            var vm = DataContext as AppointmentControlViewModel;
            var panel = new StackPanel();
            Content = panel;
            if (vm == null) return;
            panel.Children.Add(new TextBlock { Text = vm.DisplayDate + "  (" + vm.AppointmentsCount + ")", FontWeight = FontWeights.Bold });
            if (vm.DaysOfWeek != null)
            {
                var days = new StackPanel { Orientation = Orientation.Horizontal };
                DateTime sunday = DateTime.Today.AddDays(-(int)DateTime.Today.DayOfWeek);
                for (int i = 0; i < vm.DaysOfWeek.Count; i++)
                {
                    DateTime day = sunday.AddDays(i);
                    var button = new Button { Content = vm.DaysOfWeek[i].ToString(CultureInfo.CurrentCulture), MinWidth = 24 };
                    button.Click += (s, e) => DateChanged?.Invoke(this, day);
                    days.Children.Add(button);
                }
                panel.Children.Add(days);
            }
            if (vm.IsEmpty) panel.Children.Add(new TextBlock { Text = "No appointments" });
            if (vm.Appointments == null) return;
            foreach (var appointment in vm.Appointments)
            {
                int eventID = appointment.EventID;
                var button = new Button { Content = appointment.ToString(), HorizontalContentAlignment = HorizontalAlignment.Left };
                button.Click += (s, e) => EventClicked?.Invoke(this, eventID);
                panel.Children.Add(button);
            }
        }
    }

    /// <summary>The note pad tile: edits the view model's RTF document; raises NoteContentChanged when the
    /// edited text leaves the box.</summary>
    public class NoteControl : ViewModelControl
    {
        private readonly RichTextBox _box = new RichTextBox { AcceptsReturn = true, AcceptsTab = true };
        private bool _saving;

        public event EventHandler<NoteEventArgs> NoteContentChanged;

        public NoteControl()
        {
            Content = _box;
            _box.LostFocus += (s, e) => Save();
        }

        protected override void OnViewModelChanged(object sender, PropertyChangedEventArgs e)
        {
            if (!_saving) base.OnViewModelChanged(sender, e);
        }

        protected override void Rebuild()
        {
            var vm = DataContext as NoteControlViewModel;
            var range = new TextRange(_box.Document.ContentStart, _box.Document.ContentEnd);
            if (vm == null || string.IsNullOrEmpty(vm.RTFDocumentString))
            {
                range.Text = string.Empty;
                return;
            }
            using (var stream = new MemoryStream(Encoding.UTF8.GetBytes(vm.RTFDocumentString)))
                range.Load(stream, DataFormats.Rtf);
        }

        private void Save()
        {
            string rtf;
            using (var stream = new MemoryStream())
            {
                new TextRange(_box.Document.ContentStart, _box.Document.ContentEnd).Save(stream, DataFormats.Rtf);
                rtf = Encoding.UTF8.GetString(stream.ToArray());
            }
            if (DataContext is NoteControlViewModel vm)
            {
                _saving = true;
                vm.RTFDocumentString = rtf;
                _saving = false;
            }
            NoteContentChanged?.Invoke(this, new NoteEventArgs(rtf));
        }
    }

    /// <summary>A pie chart shown as its slices; clicking one raises SeriesPointClicked with its argument.</summary>
    public class PieGraphControl : UserControl
    {
        public event EventHandler<SeriesPointClickedEventArgs> SeriesPointClicked;

        public PieGraphControl(PieGraphViewModel viewModel)
        {
            var panel = new StackPanel();
            foreach (var point in viewModel.Points)
            {
                string argument = Convert.ToString(point.Argument, CultureInfo.CurrentCulture);
                var button = new Button { Content = argument + ": " + point.Value, HorizontalContentAlignment = HorizontalAlignment.Left };
                button.Click += (s, e) => SeriesPointClicked?.Invoke(this, new SeriesPointClickedEventArgs(argument));
                panel.Children.Add(button);
            }
            Content = panel;
        }
    }

    /// <summary>A chart of series over dates, shown as one line per series and point.</summary>
    public abstract class SeriesGraphControl : UserControl
    {
        protected SeriesGraphControl(SeriesGraphViewModel viewModel)
        {
            var panel = new StackPanel();
            string format = "F" + viewModel.Precision.ToString(CultureInfo.InvariantCulture);
            foreach (var series in viewModel.Series)
            {
                if (!string.IsNullOrEmpty(series.Name)) panel.Children.Add(new TextBlock { Text = series.Name, FontWeight = FontWeights.Bold });
                foreach (var point in series.Points)
                {
                    string argument = point.Argument is DateTime d ? d.ToShortDateString() : Convert.ToString(point.Argument, CultureInfo.CurrentCulture);
                    panel.Children.Add(new TextBlock { Text = argument + ": " + point.Value.ToString(format, CultureInfo.CurrentCulture) + series.ValueSuffix });
                }
            }
            Content = panel;
        }
    }

    public class LineGraphControl : SeriesGraphControl
    {
        public LineGraphControl(LineGraphViewModel viewModel) : base(viewModel) { }
    }

    public class BarGraphControl : SeriesGraphControl
    {
        public BarGraphControl(BarGraphViewModel viewModel) : base(viewModel) { }
    }

    /// <summary>The completed activities, one line each; clicking one raises CompletedActivityClicked.</summary>
    public class CompletedActivityControl : UserControl
    {
        public event EventHandler<CompletedActivityEventArgs> CompletedActivityClicked;

        public CompletedActivityControl(CompletedActivityControlViewModel viewModel)
        {
            var panel = new StackPanel();
            foreach (var activity in viewModel.Activities)
            {
                var button = new Button { Content = activity.ToString(), HorizontalContentAlignment = HorizontalAlignment.Left };
                button.Click += (s, e) => CompletedActivityClicked?.Invoke(this, new CompletedActivityEventArgs(activity.EventTypeID, activity.EventID, activity.EmployeeID));
                panel.Children.Add(button);
            }
            Content = panel;
        }
    }
}
