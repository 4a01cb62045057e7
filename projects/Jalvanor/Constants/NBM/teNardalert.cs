namespace Jalvanor.Constants.NBM
{
    /// <summary>
    /// Used in the NBM line of products
    /// </summary>
    public enum teNardalert
    {
        OK,                 // Used to exit Alert dialog
        YES,                // Used in Alert dialog
        NO,                 // Used in Alert dialog
        ON,                 // Used in Alert dialog
        OFF,                // Used in Alert dialog
        PERMANENT,          // Used in Alert dialog
        ZERO,               // Used in Alert dialog
        NOT_READY,          // Used in Alert dialog
        CONTINUOUS,         // Used in Alert dialog
        DISCRETE,           // Used in Alert dialog
        NOR,                // Used in Alert dialog, this is the Normalize Function used in Standard Probes.
        XYZ,                // Used in Alert dialog, this is the isotropic Function.
        HST,                // Used in Alert dialog
        MON,                // Used in Alert dialog
        SPA,                // Used in Alert dialog
        CON,                // Used in Alert dialog
        TIM,                // Used in Alert dialog
        N1,                 // Used in Alert dialog
        N2,                 // Used in Alert dialog
        S1,                 // Used in Alert dialog
        S2,                 // Used in Alert dialog
        T1,                 // Used in Alert dialog
        T2,                 // Used in Alert dialog
        C1,                 // Used in Alert dialog
        C2,                 // Used in Alert dialog
        E,                  // Used in Alert dialog
        H,                  // Used in Alert dialog
        S,                  // Used in Alert dialog
        E_H,                // Used in Alert dialog
        A,                  // Used in Alert dialog
        B,                  // Used in Alert dialog
        C,                  // Used in Alert dialog
        D,                  // Used in Alert dialog
        FROZEN,             // Used in Alert dialog
        NORMAL,             // Used in Alert dialog
        DIFF,               // Used in Alert dialog
        DMS,                // Used in Alert dialog
        MINDEC,             // Used in Alert dialog
        DEGDEC,             // Used in Alert dialog
        ACT,                // Used in Alert dialog
        AVG,                // Used in Alert dialog
        MAX,                // Used in Alert dialog
        MAX_AVG,            // Used in Alert dialog
        GRAPH_MAX,          // Used in Alert dialog
        GRAPH_MIN,          // Used in Alert dialog
        GRAPH_AVG,          // Used in Alert dialog
        GRAPH_MAX_AVG_MIN,  // Used in Alert dialog
        GRAPH_POSTAVG,      // Used in Alert dialog
        V2_m2,              // Used in Alert dialog
        V_m,                // Used in Alert dialog
        A_m,                // Used in Alert dialog
        mW_cm2,             // Used in Alert dialog
        W_m2,               // Used in Alert dialog
        Percent,            // Used in Alert dialog
        UPPER_THRHLD,       // Used in Alert dialog
        OUT_OF_GAP,         // Used in Alert dialog
        FIRST,              // Used in Alert dialog
        LAST,               // Used in Alert dialog
        ALL,                // Used in Alert dialog
        FIRST_AND_LAST,     // Used in Alert dialog
        FIXED_COMBI,        // Used in Alert dialog
        SELECTED,           // Used in Alert dialog
        FIXED_TRIAD,        // Used in Alert dialog
        VARIABLE,           // Used in Alert dialog
        BIG,                // Used in Alert dialog
        SMALL,              // Used in Alert dialog
        FACTORY,            // Used in Alert dialog
        USER,               // Used in Alert dialog
        OVERDRIVE,          // Used in Alert dialog
        LOW_LEVEL,          // Used in Alert dialog
        STOP,               // Used in display of Switch ON/OFF
        SWITCH,             // Used in display of Switch ON/OFF
        NO_SWITCH,          // Used in display of Switch ON/OFF
        PWR_LINE,           // Used in display of Power Source
        BATTERY,            // Used in display of Power Source
        
        NO_ENUM_VALUE       // This needs to be the last item.
    }
}
