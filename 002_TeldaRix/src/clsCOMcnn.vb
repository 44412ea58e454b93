Imports System.Data.Common
Imports System.Runtime.InteropServices

''' <summary>
''' Carries a DbConnection to COM clients of clsDataSQLTools.CreateCnnCOM.
''' </summary>
<ComVisible(True)>
Public Class clsCOMcnn

    Public Property Cnn As DbConnection

End Class
