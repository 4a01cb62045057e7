namespace Jalvanor.NBM_TS {

    /// <summary>
    /// Handler to be called whenever one or more limit values was (have been) changed
    /// </summary>
    /// <param name="sender">Sender instance</param>
    /// <param name="e">Number of changed limit values</param>
    public delegate void LimitValueChangedDelegate(object sender, LimitValueChangedEventArgs e);

    }
