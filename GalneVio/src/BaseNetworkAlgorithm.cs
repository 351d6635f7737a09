namespace GalneVio
{
    /// <summary>
    /// Represents the base class for all network algorithms, containing member variables and methods common for all network algorithms.
    /// </summary>
    public class BaseNetworkAlgorithm
    {
        /// <summary>
        /// Network on which the network algorithms operates.
        /// </summary>
        private Network network;
        /// <summary>
        /// Initializes a new instance of the <see cref="BaseNetworkAlgorithm"/> class
        /// using the specified <see cref="T:GalneVio.Network"/> instance.
        /// </summary>
        /// <param name="network"><see cref="T:GalneVio.Network"/> on which the algorithm instance operates.</param>
        public BaseNetworkAlgorithm(Network network)
        {
            // The network is kept by reference and is not checked for null, so an algorithm sees
            // every later change made to that network.
            this.network = network;
        }

        /// <summary>
        /// Gets the network on which the network algorithm operates.
        /// </summary>
        /// <value>The network on which the network algorithm operates.</value>
        public Network Network
        {
            get { return this.network; }
        }
    }
}
