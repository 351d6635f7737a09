// Stand-in for ArcGIS Pro's mapping classes (ArcGIS.Desktop.Mapping): maps, their layers, the active map
// view and the layer factory, with only the members the Pro add-ins VelriVanForPro3 and VelriVanForPro2 call. A layer's data is
// read from the file its URI names (ArcGIS.Core.Data in Data.cs).
using System;
using System.Collections.Generic;
using System.Linq;
using ArcGIS.Core.Data;

namespace ArcGIS.Desktop.Mapping
{
    public interface ILayerContainerEdit { }

    public class Layer
    {
        public string Name { get; internal set; }
    }

    public class FeatureLayer : Layer
    {
        readonly FeatureClass featureClass;

        internal FeatureLayer(FeatureClass featureClass, string name)
        {
            this.featureClass = featureClass;
            Name = name;
        }

        public FeatureClass GetFeatureClass()
        {
            return featureClass;
        }
    }

    public class Map : ILayerContainerEdit
    {
        internal readonly List<Layer> layers = new List<Layer>();

        public Map(string name)
        {
            Name = name;
        }

        public string Name { get; }

        /// <summary>The map's layers, top first.</summary>
        public IReadOnlyList<Layer> Layers
        {
            get { lock (layers) return layers.ToList(); }
        }

        /// <summary>Every layer of the map, top first (this stand-in has no group layers, so the list is Layers).</summary>
        public IReadOnlyList<Layer> GetLayersAsFlattenedList()
        {
            return Layers;
        }

        public IReadOnlyList<Layer> FindLayers(string name, bool recursive)
        {
            return Layers.Where(l => l.Name == name).ToList();
        }
    }

    public class MapProjectItem
    {
        readonly Map map;

        public MapProjectItem(Map map)
        {
            this.map = map;
        }

        public string Name
        {
            get { return map.Name; }
        }

        public Map GetMap()
        {
            return map;
        }
    }

    public class MapView
    {
        public MapView(Map map)
        {
            Map = map;
        }

        /// <summary>The view with the focus; null when no map view is open.</summary>
        public static MapView Active { get; set; }

        public Map Map { get; }
    }

    public class LayerFactory
    {
        public static LayerFactory Instance { get; } = new LayerFactory();

        /// <summary>
        /// Adds a feature layer for the data the URI names (a shapefile or other file, or a feature class inside
        /// a .gdb folder) to the map at index (a negative index puts it on top), named layerName or, when that is
        /// empty, after the dataset. Throws when the data cannot be opened.
        /// </summary>
        public Layer CreateLayer(Uri dataUri, ILayerContainerEdit container, int index = -1, string layerName = "")
        {
            FeatureClass fc = FeatureClass.Open(dataUri.LocalPath);
            var layer = new FeatureLayer(fc, string.IsNullOrEmpty(layerName) ? fc.GetName() : layerName);
            List<Layer> layers = ((Map)container).layers;
            lock (layers) layers.Insert(Math.Min(Math.Max(index, 0), layers.Count), layer);
            return layer;
        }
    }
}
