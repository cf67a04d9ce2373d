''' <summary>
''' Resource that win_DataSetFromShapefile.xaml declares under the key "datasetList". Nothing
''' looks the key up, so the class holds nothing.
''' </summary>
Public Class DatasetsList

End Class
