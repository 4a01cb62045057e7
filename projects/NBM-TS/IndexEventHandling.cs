using System;

namespace Jalvanor.NBM_TS {
    /// <summary>
    /// Delegate for event signaling click on column containing checkboxes
    /// </summary>
    /// <param name="sender">Sender instance</param>
    /// <param name="e">Event arguments containg changed column name</param>
    public delegate void ColumnSelectedClickedDelegate(IndexBase sender, IndexEventArgs e);

    /// <summary>
    /// Delegate for event signaling that a certain dataset got (un-) selected
    /// </summary>
    /// <param name="sender">Sender instance</param>
    /// <param name="e">Event arguments containg dataset name and marker state</param>
    public delegate void MarkedDatasetChangedDelegate(IndexBase sender, IndexEventArgs e);

    /// <summary>
    /// Delegate for event signaling that a certain dataset was chosen to be played
    /// </summary>
    /// <param name="sender">Sender instance</param>
    /// <param name="e">Event arguments containg dataset name</param>
    public delegate void PlayInfoButtonClickedDelegate(IndexBase sender, IndexEventArgs e);

    /// <summary>
    /// Delegate for event signaling that the stop button was clicked
    /// </summary>
    /// <param name="sender">Sender instance</param>
    /// <param name="e">Event arguments</param>
    public delegate void StopInfoButtonClickedDelegate(IndexBase sender, EventArgs e);
    }
