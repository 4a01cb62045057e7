/*
 * Declares three event delegate types, each passing the raising CDatasetArchive as sender plus
 * plain EventArgs.
 */
using System;

namespace Jalvanor.DatasetArchive.NBM
{
    public delegate void DatasetArchiveOpenedDelegate(CDatasetArchive sender, EventArgs e);
    public delegate void DatasetArchiveClosedDelegate(CDatasetArchive sender, EventArgs e);
    public delegate void DatasetArchiveModifiedDelegate(CDatasetArchive sender, EventArgs e);
}
