' Stand-in for the JRO JetEngine that compacts Access databases, which can't be had here. It works
' on the files of the ADODB stand-in beside it.

Namespace JRO

    Public Class JetEngine
        ' Writes the source's tables and rows to the destination, under the destination's password,
        ' without the source's indentation. A destination that exists already is refused.
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal DestConnection As String)
            Dim Data As DataSet = ADODB.DatabaseFile.Open(SourceConnection)
            Data.ExtendedProperties("Password") = ADODB.DatabaseFile.Part(DestConnection, "Jet OLEDB:Database Password")
            Using Stream As New IO.FileStream(ADODB.DatabaseFile.Part(DestConnection, "Data Source"), IO.FileMode.CreateNew)
                Using Writer As Xml.XmlWriter = Xml.XmlWriter.Create(Stream)
                    Data.WriteXml(Writer, XmlWriteMode.WriteSchema)
                End Using
            End Using
        End Sub
    End Class

End Namespace
