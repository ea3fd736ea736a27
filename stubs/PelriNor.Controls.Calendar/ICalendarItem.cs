// Stand-in for the maker's calendar control library (not to be had): an item the calendar shows.
// Only the member LinqLayer calls through it (ScheduledEventManager: itm.Identity).
namespace PelriNor.Controls.Calendar
{
    public interface ICalendarItem
    {
        int Identity { get; }
    }
}
