/*
 * Names a group, with a description, and holds its report assignments, the links that tie it to
 * reports.
 */
using System.Collections.Generic;

namespace bradavel.reporting.data.entities
{
    public class Groups
    {
        #region Constructor

        public Groups()
        {
            // Starts empty, never null, for new instances.
            AssignGroupsReports = new HashSet<AssignGroupsReports>();
        }

        #endregion

        #region Properties

        public int ID { get; set; }

        public string Group { get; set; }

        public string Description { get; set; }

        public virtual ICollection<AssignGroupsReports> AssignGroupsReports { get; set; }

        #endregion

    }

}
