using System.Collections.Generic;
using AlroLor.Module.Models;

namespace AlroLor.Module.Services
{
    public interface IRecurrenceEngine
    {
        /// <summary>The repeating series the appointments belong to, by repeat ID.</summary>
        Dictionary<int, RepeatingGroup> GetRepeatingGroups(List<AppointmentModel> repeatingAppointments);
    }
}
