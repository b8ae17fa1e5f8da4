''' <summary>
''' Holds one named entry made of a name, a data string and an optional description, all set once in
''' the constructor and read back through the getters. ToString returns the name, so a control that
''' lists objects by ToString shows the name while GetData supplies the value. Each member catches
''' any exception and shows its text when Show_Error is set, after which the functions return
''' Nothing.
''' </summary>
Public Class DataItem

    Dim ItemData As String
    Dim Name As String
    Dim Desc As String
#Region "Methods"
    ''' <summary>
    ''' When DescArgument is omitted, GetDesc returns Nothing.
    ''' </summary>
    Public Sub New(ByVal NameArgument As String, ByVal Value As String, Optional ByVal DescArgument As String = Nothing)
        Try
            Name = NameArgument
            ItemData = Value
            Desc = DescArgument
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Public Overrides Function ToString() As String
        Try
            Return Name
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    Public Function GetData() As String
        Try
            Return ItemData
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    Public Function GetDesc() As String
        Try
            Return Desc
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function
#End Region
End Class
