/*
 * Declares the delegate signatures for dataset change notifications, and all but one pass the
 * affected CDataset first.
 */
using System;

namespace Jalvanor.Datasets.NBM
{
	#region Deklarationen

	#region delegates

	public delegate void ImageChangedDelegate(CDataset Dataset, ImageChangedEventArgs e);
	public delegate void AddressChangedDelegate(CDataset Dataset);
	public delegate void SubDatasetAddedDelegate(CDataset Dataset, SubDatasetAddedEventArgs e);
	public delegate void TextCommentChangedDelegate(CDataset Dataset);
	/// <summary>
	/// This one carries no dataset, only the event arguments.
	/// </summary>
	public delegate void TempValueChangedDelegate(EventArgs e);
	#endregion delegates

	#endregion Deklarationen
}
