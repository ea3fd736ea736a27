/*
 * Assignment record tied to a project id and to a contact by both integer id and Guid, with
 * description and timestamps.
 */
using System;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels.Project
{
    public class ProjectAssignmentModel
    {
        public int Id { get; set; }
        public int ProjectId { get; set; }
        public int ContactId { get; set; }
        public Guid ContactExtId { get; set; }
        public string Description { get; set; }
        public DateTime CreatedDate { get; set; }
        public DateTime? ModifiedDate { get; set; }
    }
}
