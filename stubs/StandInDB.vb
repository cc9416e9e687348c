' Stand-in for the Oracle database of the retail system: one DataSet, read from and written
' back to an XML file (with its schema) beside the program. clsCommDB.pfcDBOpen loads it; the
' other stand-ins read it from here.
Option Strict On

Namespace StandIn

    Friend Module MateDB

        ''' <summary>The loaded database, or Nothing before pfcDBOpen.</summary>
        Friend Data As DataSet
        ''' <summary>The file the database was loaded from.</summary>
        Friend FileName As String
        ''' <summary>The settings of the program that opened it (its company, store, terminal).</summary>
        Friend Settings As clsCommDB.cls初期設定

        Friend Function Open(ByVal strFile As String) As Boolean
            If Not IO.File.Exists(strFile) Then Return False
            Dim ds As New DataSet
            ds.ReadXml(strFile, XmlReadMode.ReadSchema)
            Data = ds
            FileName = strFile
            Return True
        End Function

        Friend Function Table(ByVal strName As String) As DataTable
            Return Data.Tables(strName)
        End Function

        ''' <summary>The rows of a table that fit a DataTable.Select filter.</summary>
        Friend Function Rows(ByVal strName As String, ByVal strFilter As String) As DataRow()
            Return Data.Tables(strName).Select(strFilter)
        End Function

        Friend Sub Save()
            Data.AcceptChanges()
            Data.WriteXml(FileName, XmlWriteMode.WriteSchema)
        End Sub

    End Module

End Namespace
