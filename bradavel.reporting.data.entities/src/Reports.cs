/*
 * Names a report and holds its group links and settings, so one report can sit in several groups.
 */
using System.Collections.Generic;

namespace bradavel.reporting.data.entities
{
    public class Reports
    {
        #region Constructor

        public  Reports()
        {
            // Both collections start empty, so a new report needs no null checks.
            AssignGroupsReports = new HashSet<AssignGroupsReports>();
            Settings = new HashSet<Settings>();
        }

        #endregion

        #region Properties

        public int ID { get; set; }

        public string Report { get; set; }

        public virtual ICollection<AssignGroupsReports> AssignGroupsReports { get; set; }

        public virtual ICollection<Settings> Settings { get; set; }

        #endregion

    }

}
