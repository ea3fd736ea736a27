using System;
using System.Collections.Generic;
using AlroLor.Module.Models;

namespace AlroLor.Module.Services
{
    public interface IEmployeeService
    {
        /// <summary>The first employee the predicate accepts, or null.</summary>
        EmployeeModel GetEmployee(Func<EmployeeModel, bool> predicate);

        List<EmployeeModel> GetEmployees(Func<EmployeeModel, bool> predicate);

        /// <summary>Saves what the connection test and the sync jobs change on the employee.</summary>
        void UpdateEmployee(EmployeeModel employee);
    }
}
