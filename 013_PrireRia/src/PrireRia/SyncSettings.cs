/*
 * Holds a sync schedule (times of day, a set of weekdays) and three lists of integer type codes,
 * and stores them as XML. FromString and ToString read and write the same layout: a
 * DemandForceSettings root with SyncTimes, ScheduleTypes, ContactTypes and EntityTypes children.
 * SyncCheck decides on each call what kind of scan is due. It checks the company record's flags
 * first, then matches the configured times against the current clock.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace PrireRia
{
	public class SyncSettings
	{
		/// <summary>
		/// Bit flags, so any mix of days fits in one value; for example Monday|Friday is 0x22.
		/// </summary>
		[Flags]
		public enum enDayOfWeek
		{
			Sunday = 0x01,
			Monday = 0x02,
			Tuesday = 0x04,
			Wednesday = 0x08,
			Thursday = 0x10,
			Friday = 0x20,
			Saturday = 0x40
		}
		public enum SyncResult
		{
			NoScan,
			Scan,
			FullScan,
		}

		public int DailyCount { get; set; }
		public DateTime[] SyncTimes { get; set; }
		public enDayOfWeek Days { get; set; }
		public List<int> ScheduleTypes { get; set; }
		public List<int> ContactTypes { get; set; }
		public List<int> EntityTypes { get; set; }

		/// <summary>
		/// A time matches only to the minute, so a Scan result is returned only during that one
		/// minute of the day.
		/// </summary>
		public SyncResult SyncCheck()
		{
			SyncResult result = SyncResult.NoScan;
			using (var db = new LinqLayer.MyCompany())
			{ 
				// The force flag is cleared and saved before returning, so one request yields only
				// one FullScan.
				if (db.MyCompany2.DemandForceSyncNow)
				{
					db.MyCompany2.DemandForceSyncNow = false;
					db.Save();
					return SyncResult.FullScan;
				}
				// When this setting is off, every call returns Scan and the schedule is ignored.
				if (!db.MyCompany2.DemandForceSyncEnabled)
					return SyncResult.Scan;
			}
			var baseDate = DateTime.Now;
			if (SyncTimes != null)
			{
				foreach(var time in SyncTimes)
				{
					// Entries equal to 1 Jan 1970 are skipped.
					if (time ==  new DateTime(1970,1,1)) continue;
					// With Days = 0x22, on a Friday the current flag is 0x20 and 0x22 & 0x20 ==
					// 0x20, so a time such as 14:30 matches at 14:30 that day.
					if ((Days & GetDayOfWeek()) == GetDayOfWeek() && time.Hour == baseDate.Hour && time.Minute == baseDate.Minute)
					{
						result = SyncResult.Scan;
						break;
					}
				}
			}
			return result;
		}
		public SyncSettings()
		{

		}
		/// <summary>
		/// Any parse error is swallowed, and the settings filled in up to that point are returned.
		/// </summary>
		public static SyncSettings FromString(string s)
		{
			var output = new SyncSettings();
			try
			{
				var root = XElement.Parse(s);
				var syncTimes = root.Element(XName.Get("SyncTimes"));
				var scheduleList = root.Element(XName.Get("ScheduleTypes"));
				var contactList = root.Element(XName.Get("ContactTypes"));
				var entityList = root.Element(XName.Get("EntityTypes"));
				output.DailyCount = Convert.ToInt32(syncTimes.Attribute(XName.Get("DailyCount")).Value);
				output.Days = (enDayOfWeek)Convert.ToInt32(syncTimes.Attribute(XName.Get("DayOfWeek")).Value);
				var syncTimeList = new List<DateTime>();
				if (syncTimes != null)
				{
					foreach (var time in syncTimes.Elements(XName.Get("Time")))
						syncTimeList.Add(DateTime.Parse(String.Format("{0} {1}", DateTime.Now.ToShortDateString(), time.Value)));
				}
				output.SyncTimes = syncTimeList.ToArray();
				var scheduleTypes = new List<int>();
				if (scheduleList != null)
				{
					foreach (var typ in scheduleList.Elements(XName.Get("Type")))
					{
						int x = 0;
						// Type entries that are not integers are dropped silently.
						if (Int32.TryParse(typ.Value, out x))
							scheduleTypes.Add(x);
					}
				}
				output.ScheduleTypes = scheduleTypes;
				var contactTypes = new List<int>();
				if (contactList != null)
				{
					foreach (var typ in contactList.Elements(XName.Get("Type")))
					{
						int x = 0;
						if (Int32.TryParse(typ.Value, out x))
							contactTypes.Add(x);
					}
				}
				output.ContactTypes = contactTypes;
				var entityTypes = new List<int>();
				if (entityList != null)
				{
					foreach (var typ in entityList.Elements(XName.Get("Type")))
					{
						int x = 0;
						if (Int32.TryParse(typ.Value, out x))
							entityTypes.Add(x);
					}
				}
				output.EntityTypes = entityTypes;

			}
			catch (Exception)
			{
			}
			return output;
		}
		public override string ToString()
		{
			var root = new XElement(XName.Get("DemandForceSettings"));
			var syncTimes = new XElement(XName.Get("SyncTimes"));
			var scheduleList = new XElement(XName.Get("ScheduleTypes"));
			var contactList = new XElement(XName.Get("ContactTypes"));
			var entityList = new XElement(XName.Get("EntityTypes"));
			syncTimes.Add(new XAttribute(XName.Get("DailyCount"), DailyCount));
			// Days is written as its integer value, which FromString casts back to the flags.
			syncTimes.Add(new XAttribute(XName.Get("DayOfWeek"), Convert.ToInt32(Days).ToString()));
			if (SyncTimes != null)
			{
				foreach (var time in SyncTimes)
					syncTimes.Add(new XElement(XName.Get("Time"), time.ToShortTimeString()));

			}
			root.Add(syncTimes);
			if (ScheduleTypes != null)
			{
				foreach (var typ in ScheduleTypes)
					scheduleList.Add(new XElement(XName.Get("Type"), typ.ToString()));
			}
			root.Add(scheduleList);
			if (ContactTypes != null)
			{
				foreach (var typ in ContactTypes)
					contactList.Add(new XElement(XName.Get("Type"), typ.ToString()));
			}
			root.Add(contactList);
			if (EntityTypes != null)
			{
				foreach (var typ in EntityTypes)
					entityList.Add(new XElement(XName.Get("Type"), typ.ToString()));
			}
			root.Add(entityList);
			return root.ToString();
		}
		/// <summary>
		/// Maps the system weekday to the matching flag bit; the default branch covers Saturday.
		/// </summary>
		private static enDayOfWeek GetDayOfWeek()
		{
			switch (DateTime.Now.DayOfWeek)
			{
				case DayOfWeek.Sunday: return enDayOfWeek.Sunday;
				case DayOfWeek.Monday: return enDayOfWeek.Monday;
				case DayOfWeek.Tuesday: return enDayOfWeek.Tuesday;
				case DayOfWeek.Wednesday: return enDayOfWeek.Wednesday;
				case DayOfWeek.Thursday: return enDayOfWeek.Thursday;
				case DayOfWeek.Friday: return enDayOfWeek.Friday;
				default: return enDayOfWeek.Saturday;
			}
		}
	}
}
