namespace GalneVio
{
    /// <summary>
    /// Direction of travel allowed on a polyline (from its direction attribute, see
    /// ShapefileSupport.StringToDirection), or the way an edge runs along its polyline.
    /// </summary>
    public enum Direction
    {
        /// <summary>Both ways.</summary>
        Bidirectional,
        /// <summary>From the polyline's first point to its last ("&lt;FT&gt;").</summary>
        FromTo,
        /// <summary>From the polyline's last point to its first ("&lt;TF&gt;").</summary>
        ToFrom,
        /// <summary>Blocked ("&lt;Block&gt;").</summary>
        None
    }

    /// <summary>
    /// Whether an edge (or a result) runs in the digitized order of its polyline's points.
    /// </summary>
    public enum PolylineDirection
    {
        Forward,
        Reversed,
        Reverse = Reversed
    }

    /// <summary>
    /// Kind of network. The value is stored as an int in network files (NetworkParams).
    /// </summary>
    public enum NetworkType
    {
        /// <summary>Road network (SOLDETIX algorithms).</summary>
        Road,
        /// <summary>Stream/drainage network; edges point downstream (SDN algorithms).</summary>
        SDN,
        NetTypeRoad = Road,
        NetTypeSimpleDrain = SDN,
        NT_ESRIGeodatabaseLinks = Road
    }

    /// <summary>
    /// Turns a polyline part and the .dbf record it came from into its network attributes.
    /// </summary>
    public delegate PolylineAttributes FuncGetPolylineAttrbites(Polyline polyline, DBFReader reader);
}
