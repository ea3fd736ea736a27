using System;
using NodaTime;

namespace cytelor
{
	/// <summary>
	/// Extensions for NodaTime instants, primarily for converting to different DateTime formats.
	/// </summary>
	public static class NodaTimeExtensions
	{
		/// <summary>
		/// Treats the value as local clock time whatever its Kind, so a UTC DateTime passed in is
		/// shifted by the local offset.
		/// </summary>
		public static Instant ToInstant(this DateTime source)
		{
			return Instant.FromDateTimeUtc(DateTime.SpecifyKind(source, DateTimeKind.Local).ToUniversalTime());
		}
		/// <summary>Converts an instant to an integer timestamp (Unix time).</summary>
		public static int ToUnixTimestamp(this Instant source)
		{
			// Truncates toward zero and overflows int for instants past early 2038; sub-second
			// parts are dropped.
			return (int) (source - Instant.FromUnixTimeTicks(0)).ToTimeSpan().TotalSeconds;
		}

		/// <summary>Converts an instant to the number of milliseconds since the Unix epoch.</summary>
		public static Int64 ToMillisecondsSinceUnixEpoch(this Instant source)
		{
			return (Int64)(source - Instant.FromUnixTimeTicks(0)).ToTimeSpan().TotalMilliseconds;
		}

		
		/// <summary>Converts an instant to a DateTime in the System Default zone.</summary>
		public static DateTime ToLocalTime(this Instant source)
		{
			// Uses the TZDB zone matching the system zone, so the result follows TZDB rules rather
			// than Windows ones.
			return (source.InZone(DateTimeZoneProviders.Tzdb.GetSystemDefault()).ToDateTimeOffset().LocalDateTime);
		}
	}
}
