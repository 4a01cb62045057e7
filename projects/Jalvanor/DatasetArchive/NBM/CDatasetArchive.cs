using System;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.DatasetArchive.NBM
{
    /// <summary>
    /// This is a virutal class that helps to access dataset archives by event handling.
    /// </summary>
    /// <status>Finished</status>
    public abstract class CDatasetArchive
    {
        /// <summary>
        /// Occurs when an archive were opened.
        /// </summary>
        public event DatasetArchiveOpenedDelegate DatasetArchiveOpened;

        /// <summary>
        /// This event occurs, when the access to the currently opened archive were closed.
        /// </summary>
        public event DatasetArchiveClosedDelegate DatasetArchiveClosed;

        /// <summary>
        ///  Event handling method that can be invoked by inheriting classes. 
        /// </summary>
        protected void OnDatasetArchiveOpened()
        {
            if (DatasetArchiveOpened != null)
                DatasetArchiveOpened(this, EventArgs.Empty);
        }

        /// <summary>
        /// Event handling method that can be invoked by inheriting classes.
        /// </summary>
        protected void OnDatasetArchiveClosed()
        {
            if (DatasetArchiveClosed != null)
                DatasetArchiveClosed(this, EventArgs.Empty);
        }

        /// <summary>
        /// This event occurs, when the archive were modified, which is by storing datasets.
        /// </summary>
        public event DatasetArchiveModifiedDelegate DatasetArchiveModified;

        /// <summary>
        /// This method is called by derived classes, whenever an archive were modified.
        /// </summary>
        public void OnDatasetArchiveModified()
        {
            if (DatasetArchiveModified != null)
                DatasetArchiveModified(this, EventArgs.Empty);
        }

        /// <summary>
        /// Returns actual count of datasets.
        /// </summary>
        /// <status>Finished</status>
        public abstract int CountOfDatasets { get; }

        /// <summary>
        /// Returns @c true, if archive is available for access.
        /// </summary>
        /// <status>Finished</status>
        public abstract bool IsOpened { get; }


        /// <summary>
        /// Returns size in bytes, which is occupied by the whole archive.
        /// </summary>
        /// <status>Finished</status>
        public abstract long SizeInBytes { get; }

        /// <summary>
        /// Closes an access to the currently opened archive. Event "DatabaseArchiveClosed"
        /// will be raised.
        /// </summary>
        /// <status>Finished</status>
        public abstract void CloseArchive();

        /// <summary>
        /// Store dataset to archive. Event "DatabaseArchiveModified" will be raised.
        /// </summary>
        /// <param name="Dataset">Dataset object to store.</param>
        /// <status>Finished</status>
        public abstract void StoreDataset(CDataset Dataset);

        /// <summary>
        /// Variant of the common StoreDataset method, which adds an event handler to invoke, 
        /// whenever a subdataset was added to a dataset to throw a system resource exception.
        /// This method is overrideable. When overridden in derived classes the method with the
        /// base class should be called and the sub dataset added handler added should be removed
        /// within the overridden method.
        /// </summary>
        /// <param name="Dataset">Dataset object to store.</param>
        /// <returns>Returns a clone of the stored dataset.</returns>
        /// <status>Finished</status>
        public abstract CDataset StoreDatasetWithSubDatasetAddedHandler(CDataset Dataset);

        /// <summary>
        /// Get information label (serial number and time / date stamp) of indexed data set. 
        /// This function does not call "StartOfDatasetAccess" or "Endofdatasetaccess"
        /// respectively. 
        /// </summary>
        /// <param name="Index">Zero relating index.</param>
        /// <returns><see cref="CIndexEntry"/> from dataset.</returns>
        /// <status>Finished</status>
        public abstract CIndexEntry GetIndexEntry(int Index);

        /// <summary>
        /// Read out a dataset from archive.
        /// </summary>
        /// <param name="Index">Zero relating index.</param>
        /// <returns>Dataset or null if not successful.</returns>
        /// <status>Finished</status>
        public abstract CDataset GetDataset(int Index);

        /// <summary>
        /// Delete the given dataset from the archive. Tis will forces the disk space to be re-
        /// organised. Event "DatabaseArchiveModified" will be raised.
        /// </summary>
        /// <param name="Index">Zero relating dataset index.</param>
        /// <status>Finished</status>
        public abstract bool DeleteDataset(int Index);

        /// <summary>
        /// Check, if a dataset exists without reading of it.
        /// </summary>
        /// <param name="HashValue">8 byte hash code for a dataset.</param>        
        /// <status>Finished</status>
        public abstract bool DatasetExists(byte[] HashValue);
    }
}
