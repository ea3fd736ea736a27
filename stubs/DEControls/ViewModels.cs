// Stand-in for DEControls (not to be had): the view models the dashboard controls show.
using System.Collections.ObjectModel;
using System.Windows;
using DEControls.Classes;
using DEControls.Helpers;

namespace DEControls.ViewModels
{
    public class PieGraphViewModel
    {
        public PieGraphViewModel(ObservableCollection<DataPoint> points, Utility.ScaleType argumentScaleType,
                                 Utility.ScaleType valueScaleType)
        {
            Points = points;
            ArgumentScaleType = argumentScaleType;
            ValueScaleType = valueScaleType;
        }

        public ObservableCollection<DataPoint> Points { get; }
        public Utility.ScaleType ArgumentScaleType { get; }
        public Utility.ScaleType ValueScaleType { get; }
    }

    /// <summary>Series over a date axis: one grid line every AlignmentStep units, values with Precision decimals.</summary>
    public class SeriesGraphViewModel
    {
        public SeriesGraphViewModel(ObservableCollection<DataSeries> series, Utility.DateTimeAlignment alignment,
                                    int alignmentStep, Utility.ScaleOptions scaleOptions, int precision)
        {
            Series = series;
            Alignment = alignment;
            AlignmentStep = alignmentStep;
            ScaleOptions = scaleOptions;
            Precision = precision;
        }

        public ObservableCollection<DataSeries> Series { get; }
        public Utility.DateTimeAlignment Alignment { get; }
        public int AlignmentStep { get; }
        public Utility.ScaleOptions ScaleOptions { get; }
        public int Precision { get; }
    }

    public class LineGraphViewModel : SeriesGraphViewModel
    {
        public LineGraphViewModel(ObservableCollection<DataSeries> series, Utility.DateTimeAlignment alignment,
                                  int alignmentStep, Utility.ScaleOptions scaleOptions, int precision)
            : base(series, alignment, alignmentStep, scaleOptions, precision) { }
    }

    public class BarGraphViewModel : SeriesGraphViewModel
    {
        public BarGraphViewModel(ObservableCollection<DataSeries> series, Utility.DateTimeAlignment alignment,
                                 int alignmentStep, Utility.ScaleOptions scaleOptions, int precision)
            : base(series, alignment, alignmentStep, scaleOptions, precision) { }
    }

    public class CompletedActivityControlViewModel
    {
        public CompletedActivityControlViewModel(ObservableCollection<DashboardCompletedActivity> activities)
        {
            Activities = activities;
        }

        public ObservableCollection<DashboardCompletedActivity> Activities { get; }
    }

    /// <summary>What an ActivityDetailControl tile shows: its chart (Control), its hours, or that it is empty.</summary>
    public class ActivityDetailControlViewModel : Observable
    {
        private bool _isEmpty = true;
        private FrameworkElement _control;
        private double _hours;
        private string _hoursDisplay = string.Empty;

        public bool IsEmpty { get { return _isEmpty; } set { Set(ref _isEmpty, value, nameof(IsEmpty)); } }
        public FrameworkElement Control { get { return _control; } set { Set(ref _control, value, nameof(Control)); } }

        /// <summary>Setting the hours also sets HoursDisplay ("12.5 h").</summary>
        public double Hours
        {
            get { return _hours; }
            set
            {
                Set(ref _hours, value, nameof(Hours));
                HoursDisplay = value.ToString("0.##") + " h";
            }
        }

        public string HoursDisplay { get { return _hoursDisplay; } set { Set(ref _hoursDisplay, value, nameof(HoursDisplay)); } }
    }

    /// <summary>What the AppointmentControl shows: the days of the week, a date and its appointments.</summary>
    public class AppointmentControlViewModel : Observable
    {
        private ObservableCollection<int> _daysOfWeek;
        private ObservableCollection<DashboardAppointment> _appointments = new ObservableCollection<DashboardAppointment>();
        private string _appointmentsCount = "0";
        private string _displayDate = string.Empty;
        private bool _isEmpty = true;

        /// <summary>Day-of-month numbers of this week, Sunday first.</summary>
        public ObservableCollection<int> DaysOfWeek { get { return _daysOfWeek; } set { Set(ref _daysOfWeek, value, nameof(DaysOfWeek)); } }
        public ObservableCollection<DashboardAppointment> Appointments { get { return _appointments; } set { Set(ref _appointments, value, nameof(Appointments)); } }
        public string AppointmentsCount { get { return _appointmentsCount; } set { Set(ref _appointmentsCount, value, nameof(AppointmentsCount)); } }
        public string DisplayDate { get { return _displayDate; } set { Set(ref _displayDate, value, nameof(DisplayDate)); } }
        public bool IsEmpty { get { return _isEmpty; } set { Set(ref _isEmpty, value, nameof(IsEmpty)); } }
    }

    /// <summary>What the NoteControl edits: an RTF document.</summary>
    public class NoteControlViewModel : Observable
    {
        private string _rtf = string.Empty;

        public string RTFDocumentString { get { return _rtf; } set { Set(ref _rtf, value, nameof(RTFDocumentString)); } }
    }
}
