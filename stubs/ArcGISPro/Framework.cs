// Stand-in for the ArcGIS Pro framework (ArcGIS.Desktop.Framework*): the add-in base classes, the module
// lookup and the queued task, with only the members the Pro add-ins VelriVanForPro3 and VelriVanForPro2 call. The host that loads
// an add-in (ProHost) creates its module and buttons from Config.daml and clicks them.
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using ArcGIS.Desktop.Framework.Contracts;

namespace ArcGIS.Desktop.Framework
{
    public static class FrameworkApplication
    {
        static readonly Dictionary<string, Module> modules = new Dictionary<string, Module>();

        /// <summary>The host's part: registers a module it created from an add-in's Config.daml under its id.</summary>
        public static void AddModule(string id, Module module)
        {
            lock (modules) modules[id] = module;
        }

        /// <summary>The module loaded under this DAML id, or null when no add-in declared it.</summary>
        public static Module FindModule(string id)
        {
            lock (modules) return modules.TryGetValue(id, out Module m) ? m : null;
        }
    }
}

namespace ArcGIS.Desktop.Framework.Contracts
{
    public abstract class Button
    {
        /// <summary>Called by the host when the user clicks the button.</summary>
        protected virtual void OnClick() { }
    }

    public abstract class Module
    {
        /// <summary>Asked by the host before it closes; false keeps it open.</summary>
        protected virtual bool CanUnload() { return true; }
    }
}

namespace ArcGIS.Desktop.Framework.Threading.Tasks
{
    public static class QueuedTask
    {
        /// <summary>Runs the action off the caller's thread, as Pro runs it on its worker thread.</summary>
        public static Task Run(Action action)
        {
            return Task.Run(action);
        }
    }
}
