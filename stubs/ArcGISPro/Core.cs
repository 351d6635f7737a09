// Stand-in for ArcGIS Pro's project (ArcGIS.Desktop.Core.Project): the open project and its items, as far
// as the Pro add-ins VelriVanForPro3 and VelriVanForPro2 read them. The host sets Current to the project it opened.
using System.Collections.Generic;
using System.Linq;

namespace ArcGIS.Desktop.Core
{
    public class Project
    {
        readonly List<object> items;

        public Project(params object[] items)
        {
            this.items = new List<object>(items);
        }

        /// <summary>The open project; null when none is open.</summary>
        public static Project Current { get; set; }

        /// <summary>The project's items of the given kind (e.g. MapProjectItem), in project order.</summary>
        public IEnumerable<T> GetItems<T>()
        {
            return items.OfType<T>().ToList();
        }
    }
}
