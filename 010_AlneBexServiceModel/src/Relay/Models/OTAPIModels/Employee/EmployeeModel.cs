/*
 * Employee record: name parts plus a separate full name, email, current and mobile-enabled flags,
 * three phone slots, nested credentials and timestamps.
 */
using System;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels.Employee
{
    public class EmployeeModel
    {
        public int Id { get; set; }
        /// <summary>
        /// Stored, not computed from the name parts, so it can disagree with them.
        /// </summary>
        public string FullName { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string MiddleInitial { get; set; }
        public string Email { get; set; }
        public bool Current { get; set; }

        public bool MobileEnabled { get; set; }

        public PhoneNumberModel HomeNumber { get; set; }
        public PhoneNumberModel MobileNumber { get; set; }
        public PhoneNumberModel OtherNumber { get; set; }

        public AuthCredentialsModel Credentials { get; set; }
        public DateTime CreatedDate { get; set; }
        public DateTime? ModifiedDate { get; set; }
    }
}
