/*
 * Marks a type that carries a settable collection of Activity history entries.
 */
using PortalServiceModel.Classes;
using System.Collections.Generic;

namespace PortalServiceModel.Interfaces
{
    public interface IActivity
    {
        ICollection<Activity> History { get; set; }
    }
}
