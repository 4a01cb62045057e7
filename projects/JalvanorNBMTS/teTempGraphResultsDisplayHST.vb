Imports Jalvanor.Constants.NBM

''' <summary>
''' Results display of history and timer datasets (TempGraphResultsDisplay) as the Excel values
''' part tells them apart: None shows the post-averaged value alone, in one column, as the value
''' helpers do for Post_Averaging; every other display shows max, avg and min.
''' </summary>
Friend Enum teTempGraphResultsDisplayHST
    None = teNBM.Post_Averaging
End Enum
