using System.Xml;

namespace GarteMex
{
    /// <summary>
    /// History of function run single item.
    /// Referenced by EtHistoryViewForm class.
    /// </summary>
    internal class HistoryItem
    {
        public string FunctionName { get; set; }
        public string Input1 { get; set; }
        public string Input2 { get; set; }
        public string Output { get; set; }
        public bool Success { get; set; }
        public string Parameters { get; set; }
        /// <summary>
        /// The XML element this item was read from. Deleting the item removes this node.
        /// </summary>
        public XmlNode Node { get; set; }
    }
}
