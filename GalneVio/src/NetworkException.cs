using System;

namespace GalneVio
{
    /// <summary>
    /// Represents the exception that is thrown when an exception occurs while processing a <see cref="T:GalneVio.Network"/>..
    /// </summary>
    public class NetworkException : Exception
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkException"/> class.
        /// </summary>
        public NetworkException() { }
    }
}
