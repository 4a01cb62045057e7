Imports Jalvanor.Constants.NBM

''' <summary>
''' Store range of conditional datasets (StoreRange) as the Excel values part reads it: with the
''' default range, storing all values, the status column is written beside the values.
''' </summary>
Friend Enum teDataStoreRange
    [Default] = teNBM.ALL
End Enum
