' Shared helpers read nullable columns from a data reader, returning the type's default or an
' empty string for DBNull, and raise dates to SqlDateTime's minimum.
Imports System.Data
Imports System.Data.SqlClient
Imports AIUploadClLib.Renranor.DallanorNET.AIUploadSVC
Imports System.Data.SqlTypes


Public Class Util

    Public Shared Function Nx(Of T)(ByVal reader As IDataReader, ByVal column As Integer) As T
        Dim value As T = Nothing
        If reader.IsDBNull(column) = False Then
            ' DirectCast needs the boxed value's exact type, so an Int32 column read as Long
            ' throws InvalidCastException.
            value = DirectCast(reader.GetValue(column), T)
        End If
        Return value
    End Function

    Public Shared Function Nx(ByVal reader As IDataReader, ByVal column As Integer) As String
        Dim value As String = ""
        If reader.IsDBNull(column) = False Then
            value = reader.GetString(column)
        End If
        Return value
    End Function

    Public Shared Function AsSQLDate(ByVal DateValue As Date) As DateTime

        ' Earlier dates such as Date.MinValue become the minimum; later dates pass unchanged.
        If DateValue < SqlTypes.SqlDateTime.MinValue.Value Then
            Return SqlTypes.SqlDateTime.MinValue.Value
        End If

        Return DateValue

    End Function

End Class
