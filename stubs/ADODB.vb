' Stand-in for ADO (ADODB) over the Access database engine, which can't be had here. A database is
' a file holding a DataSet's XML with its schema; its password is the DataSet's extended property
' "Password". Only the members that the program calls are here.

Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenStatic
    End Enum

    Public Enum LockTypeEnum
        adLockPessimistic
    End Enum

    Public Class Connection
        Public ConnectionString As String
        Friend Data As DataSet

        Public Sub Open()
            Data = DatabaseFile.Open(ConnectionString)
        End Sub

        Public Sub Close()
            Data = Nothing
        End Sub
    End Class

    Public Class Recordset
        Private Row As DataRow

        ' Source names a table; its first row is the current one.
        Public Sub Open(ByVal Source As String, ByVal ActiveConnection As Connection, ByVal CursorType As CursorTypeEnum, ByVal LockType As LockTypeEnum)
            If Not ActiveConnection.Data.Tables.Contains(Source) Then
                Throw New DataException("Could not find table '" & Source & "'.")
            End If
            Row = ActiveConnection.Data.Tables(Source).Rows(0)
        End Sub

        Public ReadOnly Property Fields(ByVal Name As String) As Field
            Get
                Return New Field(Row(Name))
            End Get
        End Property

        Public Sub Close()
            Row = Nothing
        End Sub
    End Class

    Public Class Field
        Public ReadOnly Value As Object

        Friend Sub New(ByVal FieldValue As Object)
            Value = FieldValue
        End Sub
    End Class

    ' Reads a database file named by a connection string, and its parts.
    Friend Module DatabaseFile
        Function Part(ByVal ConnectString As String, ByVal Key As String) As String
            Dim Builder As New DbConnectionStringBuilder
            Dim Value As Object = Nothing
            Builder.ConnectionString = ConnectString
            Builder.TryGetValue(Key, Value)
            Return CStr(Value)
        End Function

        Function Open(ByVal ConnectString As String) As DataSet
            Dim Data As New DataSet
            Using Stream As IO.Stream = IO.File.OpenRead(Part(ConnectString, "Data Source"))
                Data.ReadXml(Stream, XmlReadMode.ReadSchema)
            End Using
            If CStr(Data.ExtendedProperties("Password")) <> Part(ConnectString, "Jet OLEDB:Database Password") Then
                Throw New DataException("Not a valid password.")
            End If
            Return Data
        End Function
    End Module

End Namespace
