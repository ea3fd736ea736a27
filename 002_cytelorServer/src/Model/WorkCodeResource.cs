/*
 * Plain internal data class for a work code, holding an id, a name, a number, a pto flag and a
 * long description.
 */
using System.Data.Common;
using Nancy;
using Newtonsoft.Json;
using cytelor.Server.Extensions;
using Nancy.Json;

namespace cytelor.Server.Model
{
    class WorkCodeResource
    {
        public int id { get; set; }
        public string name { get; set; }
        public string number { get; set; }
        public bool pto { get; set; }
        public string long_description { get; set; }
    }
}
