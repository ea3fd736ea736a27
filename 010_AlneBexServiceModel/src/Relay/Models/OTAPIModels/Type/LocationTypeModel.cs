/*
 * Lookup entry pairing an integer Id with a location type description.
 */
using System;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels.Type
{
    public class LocationTypeModel
    {
        public int Id { get; set; }
        public string Description { get; set; }
    }
}
