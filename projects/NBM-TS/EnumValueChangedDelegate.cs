using Jalvanor.Constants.NBM;

namespace Jalvanor.NBM_TS {

    /// <summary>
    /// Delegate for event signaling enum value changed
    /// </summary>
    /// <param name="sender">Sender instance</param>
    /// <param name="Value">Changed value</param>
    public delegate void EnumValueChangedDelegate(object sender, teNBM Value);


    }
