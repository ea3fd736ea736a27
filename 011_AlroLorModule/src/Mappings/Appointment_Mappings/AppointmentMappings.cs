using System;
using AutoMapper;
using LinqLayer;
using Microsoft.Exchange.WebServices.Data;
using AlroLor.Module.Models;

namespace AlroLor.Module.Mappings.Appointment_Mappings
{
    /// <summary>
    /// Maps between the database appointments (Schedule, tblScheduleRepeat) and the calendar sync's
    /// models. A mailbox subject "contact ~ subject (status)" gives the appointment its subject part
    /// only; durations are minutes.
    /// </summary>
    public class AppointmentMappings : Profile
    {
        public AppointmentMappings()
        {
            CreateMap<Schedule, AppointmentModel>()
                .ForMember(dest => dest.Duration, opt => opt.MapFrom(src => src.DurationHr * 60 + src.DurationMin));

            CreateMap<AppointmentModel, Schedule>()
                .ForMember(dest => dest.ScheduleBegin, opt => opt.MapFrom(src => src.ScheduleBegin))
                .ForMember(dest => dest.ScheduleEnd, opt => opt.MapFrom(src => src.ScheduleEnd))
                .ForMember(dest => dest.DurationHr, opt => opt.MapFrom(src => src.Duration / 60))
                .ForMember(dest => dest.DurationMin, opt => opt.MapFrom(src => src.Duration % 60))
                .ForMember(dest => dest.IsAllDay, opt => opt.MapFrom(src => src.IsAllDay))
                .ForMember(dest => dest.DisplayAs, opt => opt.MapFrom(src => src.DisplayAs))
                .ForMember(dest => dest.Notes, opt => opt.MapFrom(src => src.Notes))
                .ForMember(dest => dest.ScheduleRepeatID, opt => opt.MapFrom(src => src.ScheduleRepeatID))
                .ForAllOtherMembers(opt => opt.Ignore());

            CreateMap<EWSAppointmentModel, Schedule>()
                .ForMember(dest => dest.ScheduleBegin, opt => opt.MapFrom(src => src.Start))
                .ForMember(dest => dest.ScheduleEnd, opt => opt.MapFrom(src => src.End))
                .ForMember(dest => dest.DurationHr, opt => opt.MapFrom(src => (int)(src.End - src.Start).TotalMinutes / 60))
                .ForMember(dest => dest.DurationMin, opt => opt.MapFrom(src => (int)(src.End - src.Start).TotalMinutes % 60))
                .ForMember(dest => dest.IsAllDay, opt => opt.MapFrom(src => src.IsAllDayEvent))
                .ForMember(dest => dest.DisplayAs, opt => opt.MapFrom(src => SubjectPart(src.Subject)))
                .ForMember(dest => dest.Notes, opt => opt.MapFrom(src => src.Body))
                .ForAllOtherMembers(opt => opt.Ignore());

            CreateMap<RepeatAppointmentModel, Schedule>()
                .ForMember(dest => dest.DurationHr, opt => opt.MapFrom(src => src.Duration / 60))
                .ForMember(dest => dest.DurationMin, opt => opt.MapFrom(src => src.Duration % 60))
                .ForMember(dest => dest.IsAllDay, opt => opt.MapFrom(src => src.IsAllDay))
                .ForMember(dest => dest.DisplayAs, opt => opt.MapFrom(src => src.DisplayAs))
                .ForMember(dest => dest.Notes, opt => opt.MapFrom(src => src.Notes))
                .ForAllOtherMembers(opt => opt.Ignore());

            CreateMap<EWSAppointmentModel, RepeatAppointmentModel>()
                .ForMember(dest => dest.DisplayAs, opt => opt.MapFrom(src => SubjectPart(src.Subject)))
                .ForMember(dest => dest.Notes, opt => opt.MapFrom(src => src.Body))
                .ForMember(dest => dest.IsAllDay, opt => opt.MapFrom(src => src.IsAllDayEvent))
                .ForMember(dest => dest.Duration, opt => opt.MapFrom(src => (int)src.Duration.TotalMinutes))
                .ForAllOtherMembers(opt => opt.Ignore());

            CreateMap<Schedule, tblScheduleRepeat>()
                .ForMember(dest => dest.fldDisplayAs, opt => opt.MapFrom(src => src.DisplayAs))
                .ForMember(dest => dest.IsAllDay, opt => opt.MapFrom(src => (bool?)src.IsAllDay))
                .ForAllOtherMembers(opt => opt.Ignore());

            CreateMap<Appointment, EWSAppointmentModel>()
                .ForMember(dest => dest.UniqueID, opt => opt.MapFrom(src => src.Id.UniqueId))
                .ForMember(dest => dest.OTLinkID, opt => opt.MapFrom(src => LinkOf(src)))
                .ForMember(dest => dest.Body, opt => opt.MapFrom(src => src.Body == null ? null : src.Body.Text))
                .ForMember(dest => dest.NumberOfOccurrences, opt => opt.Ignore())
                .ForMember(dest => dest.DeletedOccurrences, opt => opt.Ignore())
                .AfterMap((src, dest) => dest.DeletedOccurrences = src.DeletedOccurrences);
        }

        /// <summary>The subject after the first "~" without its status; the whole subject when it has no "~".</summary>
        private static string SubjectPart(string subject)
        {
            subject = subject ?? string.Empty;
            var split = subject.IndexOf("~");
            return OMXUtility.StripStatus(split == -1 ? subject : subject.Substring(split + 1)).Trim();
        }

        private static string LinkOf(Appointment appointment)
        {
            return appointment.TryGetProperty(OMXUtility.extendedPropertyOTLinkID, out string link) ? link : null;
        }
    }
}
