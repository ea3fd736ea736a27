/*
 * Groups changed items into Add, Edit and Delete lists, plus id-only shapes naming an item by Guid
 * or integer.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels.Delta
{
    public class DeltaModel
    {
        public List<Object> Add { get; set; }
        public List<Object> Edit { get; set; }
        public List<Object> Delete { get; set; }

        /// <summary>
        /// All three lists start empty rather than null on a new instance.
        /// </summary>
        public DeltaModel()
        {
            this.Add = new List<Object>();
            this.Edit = new List<Object>();
            this.Delete = new List<Object>();
        }
    }

    public class DeltaItemGuidIdModel
    {
        public Guid ExternalIdentifier { get; set; }
    }

    public class DeltaItemIntIdModel
    {
        public Int32 Id { get; set; }
    }
}
