// Stand-in for DEControls (not to be had): the data classes and event arguments of the dashboard controls.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using DEControls.Helpers;

namespace DEControls.Classes
{
    public abstract class Observable : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void Set<T>(ref T field, T value, string name)
        {
            field = value;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }

    /// <summary>One point of a chart: its argument (a name or a date) and its value.</summary>
    public class DataPoint : Observable
    {
        private object _argument;
        private double _value;

        public DataPoint(object argument, double value)
        {
            _argument = argument;
            _value = value;
        }

        public object Argument { get { return _argument; } set { Set(ref _argument, value, nameof(Argument)); } }
        public double Value { get { return _value; } set { Set(ref _value, value, nameof(Value)); } }
    }

    /// <summary>A named series of points for the line and bar charts; ValueSuffix follows each value.</summary>
    public class DataSeries
    {
        public DataSeries(string name, ObservableCollection<DataPoint> points, Utility.ScaleType argumentScaleType,
                          Utility.ScaleType valueScaleType, string valueSuffix = "")
        {
            Name = name;
            Points = points;
            ArgumentScaleType = argumentScaleType;
            ValueScaleType = valueScaleType;
            ValueSuffix = valueSuffix;
        }

        public string Name { get; }
        public ObservableCollection<DataPoint> Points { get; }
        public Utility.ScaleType ArgumentScaleType { get; }
        public Utility.ScaleType ValueScaleType { get; }
        public string ValueSuffix { get; }
    }

    public class SeriesPointClickedEventArgs : EventArgs
    {
        public SeriesPointClickedEventArgs(string seriesPoint) { SeriesPoint = seriesPoint; }
        public string SeriesPoint { get; }
    }

    public class NoteEventArgs : EventArgs
    {
        public NoteEventArgs(string documentData) { DocumentData = documentData; }
        public string DocumentData { get; }
    }

    public class CompletedActivityEventArgs : EventArgs
    {
        public CompletedActivityEventArgs(int eventTypeID, int eventID, int employeeID)
        {
            EventTypeID = eventTypeID;
            EventID = eventID;
            EmployeeID = employeeID;
        }

        public int EventTypeID { get; }
        public int EventID { get; }
        public int EmployeeID { get; }
    }

    /// <summary>One line of the completed activity tile.</summary>
    public class DashboardCompletedActivity
    {
        public string Description { get; set; }
        public string ContactName { get; set; }
        public string Hours { get; set; }
        public string Type { get; set; }
        public int EventID { get; set; }
        public int EventTypeID { get; set; }
        public int EmployeeID { get; set; }

        public override string ToString()
        {
            return string.Format("{0}  {1}  {2}  {3}", Type, Description, ContactName, Hours);
        }
    }

    /// <summary>One appointment of the schedule tile.</summary>
    public class DashboardAppointment
    {
        public DashboardAppointment(string startTime, string endTime, string description, string companyName,
                                    DateTime date, int eventID)
        {
            StartTime = startTime;
            EndTime = endTime;
            Description = description;
            CompanyName = companyName;
            Date = date;
            EventID = eventID;
        }

        public string StartTime { get; }
        public string EndTime { get; }
        public string Description { get; }
        public string CompanyName { get; }
        public DateTime Date { get; }
        public int EventID { get; }

        public override string ToString()
        {
            return string.Format("{0} - {1}  {2}  {3}", StartTime, EndTime, Description, CompanyName);
        }
    }
}

namespace DEControls.Helpers
{
    public static class Utility
    {
        public enum ScaleType { Bit, Linear, Number, Time }
        public enum DateTimeAlignment { Day }
        public enum ScaleOptions { Standard }
    }
}
