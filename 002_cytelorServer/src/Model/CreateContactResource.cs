/*
 * Plain data class for creating a contact: company, email, names, work phone, spouse names and two
 * integer type ids, with no validation of any field.
 */
namespace cytelor.Server.Model
{
    public class CreateContactResource
    {
        public string company_name { get; set; }

        public string email_address { get; set; }

        public string first_name { get; set; }

        public string last_name { get; set; }

        public string work_phone { get; set; }

        public string spouse_firstName { get; set; }

        public string spouse_lastName { get; set; }

        public int entity_type_id { get; set; }

        public int contact_type_id { get; set; }

    }
}
