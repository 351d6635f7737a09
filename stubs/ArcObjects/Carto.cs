// Stand-in for ArcMap's maps and layers (ESRI.ArcGIS.Carto, ESRI.ArcGIS.esriSystem.UID), with only the members the
// add-in CYVOVODesktop calls. A feature layer's data is a feature class opened from a file (Geodatabase.cs).
using System.Collections.Generic;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.esriSystem
{
    /// <summary>A unique identifier of an interface or class, such as "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}".</summary>
    public interface UID
    {
        object Value { get; set; }
    }

    public class UIDClass : UID
    {
        public object Value { get; set; }
    }
}

namespace ESRI.ArcGIS.Carto
{
    public interface ILayer
    {
        string Name { get; set; }
        /// <summary>False when the layer's data source is missing.</summary>
        bool Valid { get; }
    }

    public interface IFeatureLayer : ILayer
    {
        IFeatureClass FeatureClass { get; set; }
    }

    public interface IEnumLayer
    {
        void Reset();
        /// <summary>The next layer, or null after the last one.</summary>
        ILayer Next();
    }

    public interface IActiveView
    {
        void Refresh();
    }

    public interface IMap
    {
        int LayerCount { get; }
        /// <summary>The map's layers that support the interface uid names, top first.</summary>
        IEnumLayer Layers(UID uid, bool recursive);
        /// <summary>Adds the layer on top of the map.</summary>
        void AddLayer(ILayer layer);
    }

    public class FeatureLayer : IFeatureLayer
    {
        public string Name { get; set; }
        public IFeatureClass FeatureClass { get; set; }

        public bool Valid
        {
            get { return FeatureClass != null; }
        }
    }

    /// <summary>A map with its layers, top first. It has no group layers and draws nothing.</summary>
    public class Map : IMap, IActiveView
    {
        readonly List<ILayer> layers = new List<ILayer>();

        public int LayerCount
        {
            get { return layers.Count; }
        }

        /// <summary>The layers, top first, for the host.</summary>
        public IReadOnlyList<ILayer> AllLayers
        {
            get { return layers.ToArray(); }
        }

        /// <summary>
        /// The add-in asks for the feature layers (the uid of IGeoFeatureLayer); every layer of this map is a
        /// feature layer, so all of them are enumerated.
        /// </summary>
        public IEnumLayer Layers(UID uid, bool recursive)
        {
            return new EnumLayer(layers.ToArray());
        }

        public void AddLayer(ILayer layer)
        {
            layers.Insert(0, layer);
        }

        /// <summary>Redraws the view: there is nothing to draw here.</summary>
        public void Refresh() { }

        class EnumLayer : IEnumLayer
        {
            readonly ILayer[] items;
            int next;

            public EnumLayer(ILayer[] items)
            {
                this.items = items;
            }

            public void Reset()
            {
                next = 0;
            }

            public ILayer Next()
            {
                return next < items.Length ? items[next++] : null;
            }
        }
    }
}
