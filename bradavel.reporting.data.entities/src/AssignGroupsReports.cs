/*
 * Links one group to one report, holding both foreign keys plus references to the linked objects.
 */
namespace bradavel.reporting.data.entities
{
    public class AssignGroupsReports
    {
        #region Properties

        public int ID { get; set; }

        public int FK_Group { get; set; }

        public int FK_Report { get; set; }

        public virtual Groups Groups { get; set; }

        public virtual Reports Reports { get; set; }

        #endregion

    }

}
