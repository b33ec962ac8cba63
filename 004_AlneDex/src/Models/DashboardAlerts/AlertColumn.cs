/*
 * Describes one alert column by id and label, with a hidden flag.
 */
namespace AlneDex.Models.DashboardAlerts
{
    public class AlertColumn
    {
        public string ColumnId { get; set; }
        public string ColumnLabel { get; set; }
        public bool IsHidden { get; set; }
    }
}
