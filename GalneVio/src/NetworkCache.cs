using System;
using System.IO;

namespace GalneVio
{
    /// <summary>
    /// Provides caching capabilities for storing in-memory networks temporarily
    /// on disk.  This allows the freeing of utilized memory for large network datasets.
    /// </summary>
    public class NetworkCache : IDisposable
    {
        /// <summary>
        /// File path on which the network dataset is being cached on.
        /// </summary>
        private string filePath;
        /// <summary>
        /// Value flag for class disposal.
        /// </summary>
        private bool disposed = false;
        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkCache"/> class using the specified
        /// network and file path.
        /// </summary>
        /// <param name="network">The network.</param>
        /// <param name="fileName">File path.</param>
        public NetworkCache(Network network, string fileName)
        {
            // The file name is set before writing so that, if WriteNetwork throws, the finalizer
            // still deletes whatever file was left behind.
            this.FileName = fileName;
            // The network is written once, at construction; changes made to the in-memory network
            // afterwards are not in the cache.
            NetworkStore.WriteNetwork(network, fileName);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkCache"/> class using the specified
        /// <see cref="T:GalneVio.Network"/> instance and generates a temporary filename.
        /// </summary>
        /// <param name="network">The <see cref="T:GalneVio.Network"/>  object to cache.</param>
        public NetworkCache(Network network)
            : this(network, Path.GetTempFileName())
        {
        }

        /// <summary>
        /// Gets the file name.
        /// </summary>
        /// <value>The file name.</value>
        public string FileName
        {
            get { return this.filePath; }
            private set { this.filePath = value; }
        }

        /// <summary>
        /// Loads the network and returns its value.
        /// </summary>
        /// <returns></returns>
        public Network LoadFromCache()
        {
            // Each call reads the file again and returns a new Network. After Dispose the file has
            // been deleted.
            return NetworkStore.ReadNetwork(this.FileName);
        }

        #region IDisposable Members

        /// <summary>
        /// Releases unmanaged and - optionally - managed resources
        /// </summary>
        /// <param name="disposing"><c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.</param>
        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposed)
            {
                try
                {
                    // Delete failures are swallowed and the flag is set regardless, so a file that
                    // could not be deleted is never tried again.
                    File.Delete(this.FileName);
                }
                catch { }
                finally
                {
                    this.disposed = true;
                }
            }
        }

        #endregion
        /// <summary>
        /// Releases unmanaged resources and performs other cleanup operations before the
        /// <see cref="NetworkCache"/> is reclaimed by garbage collection.
        /// </summary>
        ~NetworkCache()
        {
            this.Dispose(false);
        }

        #region IDisposable Members

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            // The file is already deleted or given up on, so the finalizer need not try again.
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
