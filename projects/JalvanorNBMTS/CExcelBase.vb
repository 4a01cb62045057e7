Friend MustInherit Class CExcelBase
    ''' <summary>
    ''' Each converter writes one block for the dataset at CurrRow and must advance CurrRow past
    ''' it.
    ''' </summary>
    Public MustOverride Sub OpenDataset(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
End Class
