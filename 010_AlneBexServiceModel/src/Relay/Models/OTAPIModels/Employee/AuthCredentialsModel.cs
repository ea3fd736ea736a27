/*
 * Credential data for an employee login: login name, encrypted password with its salt, company id
 * and a Guid token key.
 */
using System;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels.Employee
{
    public class AuthCredentialsModel
    {
        public string EncryptedPassword { get; set; }
        public int Id { get; set; }
        public int CompanyId { get; set; }
        public string Salt { get; set; }
        public string Login { get; set; }
        public Guid TokenKey { get; set; }
    }
}
