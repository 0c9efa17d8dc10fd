' Pairs an ExportDataItemInfo with an untyped value; the constructor gives each new item an empty
' info, so Info is not Nothing until a caller replaces it.
Namespace Excel
    Public Class ExportDataItem

        Public Sub New()
            _info = New ExportDataItemInfo()
        End Sub

        Private _info As ExportDataItemInfo

        Public Property Info() As ExportDataItemInfo
            Get
                Return _info
            End Get
            Set(ByVal value As ExportDataItemInfo)
                _info = value
            End Set
        End Property

        Private _value As Object

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Throws if Value, or an Info set to Nothing, is Nothing, because ToString is called
            ' on both.
            Return Info.ToString() & " " & Value.ToString()
        End Function
    End Class
End Namespace
