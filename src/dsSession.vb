Imports System.Data

Namespace Global.dalritix

    ''' <summary>
    ''' Typed dataset of session records, one row per tag read or downloaded.
    ''' </summary>
    Public Class dsSession
        Inherits DataSet

        ''' <summary>
        ''' This field keeps the typed table reachable without a lookup in Tables.
        ''' </summary>
        Private m_SessionRecord As SessionRecordDataTable

        Public Sub New()
            MyBase.New("dsSession")
            m_SessionRecord = New SessionRecordDataTable()
            Me.Tables.Add(m_SessionRecord)
        End Sub

        Public ReadOnly Property SessionRecord() As SessionRecordDataTable
            Get
                Return m_SessionRecord
            End Get
        End Property

        Public Class SessionRecordDataTable
            Inherits DataTable

            Public Sub New()
                MyBase.New("SessionRecord")
                ' indicators.readTag adds rows by position in this order: session_id, EID, weight,
                ' units. Reordering these columns would put values in the wrong columns or fail
                ' the Single conversion.
                Me.Columns.Add("session_id", GetType(String))
                Me.Columns.Add("EID", GetType(String))
                Me.Columns.Add("weight", GetType(Single))
                Me.Columns.Add("units", GetType(String))
            End Sub

            ''' <summary>
            ''' Rows.Count includes rows marked deleted until AcceptChanges is called.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

        End Class

    End Class

End Namespace
