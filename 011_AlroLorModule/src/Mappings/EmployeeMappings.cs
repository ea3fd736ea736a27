using System;
using AutoMapper;
using LinqLayer;
using AlroLor.Module.Models;

namespace AlroLor.Module.Mappings
{
    /// <summary>
    /// Employee to EmployeeModel by name. An unset date (LinqLayer's NullDate) becomes the module's
    /// own missing-date mark, OMXUtility.nullDate.
    /// </summary>
    public class EmployeeMappings : Profile
    {
        public EmployeeMappings()
        {
            CreateMap<Employee, EmployeeModel>()
                .AfterMap((src, dest) =>
                {
                    dest.ExchangeUserOAuthExpirationDate = Missing(dest.ExchangeUserOAuthExpirationDate);
                    dest.ExchangeContactLastSyncDate = Missing(dest.ExchangeContactLastSyncDate);
                    dest.ExchangeSyncAppointmentsFromDate = Missing(dest.ExchangeSyncAppointmentsFromDate);
                    dest.ExchangeAppointmentLastSyncDate = Missing(dest.ExchangeAppointmentLastSyncDate);
                    dest.ExchangeMailLastSyncDate = Missing(dest.ExchangeMailLastSyncDate);
                    dest.ExchangeTaskLastSyncDate = Missing(dest.ExchangeTaskLastSyncDate);
                });
        }

        private static DateTime Missing(DateTime date) => date <= Utility.NullDate ? OMXUtility.nullDate : date;
    }
}
