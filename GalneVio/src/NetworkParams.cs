using System;
using System.Linq;

namespace GalneVio
{
    /// <summary>
    /// Represents the network parameters.
    /// </summary>
    [Serializable]
    public class NetworkParams
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkParams"/> class.
        /// </summary>
        public NetworkParams()
        {
        }

        /// <summary>
        /// Gets or sets the network type.
        /// </summary>
        /// <value>The type of the network.</value>
        public NetworkType NetworkType
        {
            // Defaults to the enum's zero value until set.
            get;
            set;
        }

        /// <summary>
        /// Gets the source data full path.
        /// </summary>
        /// <value>The source data full path.</value>
        public string DataSourceFullPath
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the name of the from node level field.
        /// </summary>
        /// <value>The name of the from node level field.</value>
        public string FromNodeLevel
        {
            // FromNodeLevel, ToNodeLevel, Direction, FromToCost and ToFromCost hold names of
            // attribute fields, not the values themselves. Each one is null until it is set.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the name of the to node level field.
        /// </summary>
        /// <value>The name of the to node level field.</value>
        public string ToNodeLevel
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the name of the directionality field.
        /// </summary>
        /// <value>The name of the directionality field.</value>
        public string Direction
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the name of the from to cost field.
        /// </summary>
        /// <value>The name of the from to cost field.</value>
        public string FromToCost
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the name of the to from cost field.
        /// </summary>
        /// <value>The name of the to from cost field.</value>
        public string ToFromCost
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the name of the cost field read by CreateFromShapefile; empty for constant costs.
        /// </summary>
        public string AttributeName { get; set; }

        /// <summary>
        /// Gets or sets the from-to cost: the constant cost, or the factor applied to the cost field.
        /// </summary>
        public double AConst { get; set; } = 1;

        /// <summary>
        /// Gets or sets the constant to-from cost, used when no cost field is named.
        /// </summary>
        public double BConst { get; set; } = 1;

        /// <summary>
        /// Gets or sets the name of the node level field; empty for constant levels.
        /// </summary>
        public string NetworkLevelName { get; set; }

        /// <summary>
        /// Gets or sets the constant from node level.
        /// </summary>
        public int NetworkALevel { get; set; } = 1;

        /// <summary>
        /// Gets or sets the constant to node level.
        /// </summary>
        public int NetworkBLevel { get; set; } = 1;
    }
}
