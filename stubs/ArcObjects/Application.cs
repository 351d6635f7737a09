// Stand-in for the ArcMap application as the add-in CYVOVODesktop sees it (ESRI.ArcGIS.Desktop.AddIns, ESRI.ArcGIS.Framework,
// ESRI.ArcGIS.ArcMapUI): the add-in button base class, the application, its document and the document's focus map,
// with only the members the add-in calls. The host that loads the add-in (ArcMapHost) sets AddIn.Hook to its
// application, creates the buttons Config.esriaddinx names and clicks them.
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.Carto;

namespace ESRI.ArcGIS.Desktop.AddIns
{
    public abstract class Button
    {
        /// <summary>Whether the host lets the user click the button; the button sets it in OnUpdate.</summary>
        public bool Enabled { get; protected set; } = true;

        /// <summary>Called by the host when the user clicks the button.</summary>
        protected virtual void OnClick() { }

        /// <summary>Called by the host before it shows the button, to refresh its state.</summary>
        protected virtual void OnUpdate() { }
    }

    public static class AddIn
    {
        /// <summary>The host's part: the application the host hands to the add-ins it loads (My.ArcMap.Application).</summary>
        public static object Hook { get; set; }
    }
}

namespace ESRI.ArcGIS.Framework
{
    public interface IDocument { }

    /// <summary>A command or tool of the host's user interface.</summary>
    public interface ICommandItem { }

    public interface IApplication
    {
        IDocument Document { get; }
        /// <summary>The active tool; set to null to leave the current tool.</summary>
        ICommandItem CurrentTool { get; set; }
    }

    /// <summary>The running ArcMap with its open document.</summary>
    public class Application : IApplication
    {
        public Application(IDocument document)
        {
            Document = document;
        }

        public IDocument Document { get; }
        public ICommandItem CurrentTool { get; set; }
    }
}

namespace ESRI.ArcGIS.ArcMapUI
{
    public interface IMxDocument
    {
        IMap FocusMap { get; }
    }

    /// <summary>A map document whose focus map is the one it was opened with.</summary>
    public class MxDocument : Framework.IDocument, IMxDocument
    {
        public MxDocument(IMap focusMap)
        {
            FocusMap = focusMap;
        }

        public IMap FocusMap { get; }
    }
}
