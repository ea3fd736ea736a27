/*
 * Number and Ext are free text; Type is an integer code.
 */
using System;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels
{
    public class PhoneNumberModel
    {
        public string Ext { get; set; }
        public string Number { get; set; }
        public int Type { get; set; }
    }
}
