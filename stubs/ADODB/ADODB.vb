' Stand-in for the ADODB COM library (ActiveX Data Objects): the members the program calls,
' handed on to SQLite through Mono.Data.Sqlite. A Recordset reads all rows of its query when it
' is opened; field names are matched without regard to case and ? parameters bind by position.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    Public Enum DataTypeEnum
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    Public Class Connection
        Friend Db As SqliteConnection

        Public Sub Open(ConnectionString As String)
            Db = New SqliteConnection(ConnectionString)
            Db.Open()
        End Sub

        Public Function Execute(CommandText As String) As Recordset
            Execute = New Recordset
            Execute.Open(CommandText, Me)
        End Function

        ' Recordsets opened on this connection count as closed once it is closed, as in ADO.
        Public Sub Close()
            Db.Dispose()
            Db = Nothing
        End Sub
    End Class

    Public Class Parameter
        Public Name As String
        Public Type As DataTypeEnum
        Public Direction As ParameterDirectionEnum
        Public Size As Integer
        Public Value As Object
    End Class

    Public Class Parameters
        Inherits List(Of Parameter)

        Public Sub Append(Item As Parameter)
            Add(Item)
        End Sub
    End Class

    Public Class Command
        Public ActiveConnection As Connection
        Public CommandText As String
        Public CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        Public ReadOnly Parameters As New Parameters

        Public Function CreateParameter(Name As String, Type As DataTypeEnum, Direction As ParameterDirectionEnum,
                                        Size As Integer, Value As Object) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        Public Function Execute() As Recordset
            Execute = New Recordset
            Execute.Open(Me)
        End Function
    End Class

    Public Class Field
        Private ReadOnly Row As Object()
        Private ReadOnly Index As Integer

        Friend Sub New(row As Object(), index As Integer)
            Me.Row = row
            Me.Index = index
        End Sub

        Public ReadOnly Property Value As Object
            Get
                Return Row(Index)
            End Get
        End Property
    End Class

    Public Class Fields
        Private ReadOnly Rs As Recordset

        Friend Sub New(rs As Recordset)
            Me.Rs = rs
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Dim i As Integer = If(TypeOf Index Is String,
                    Array.FindIndex(Rs.Names, Function(n) String.Equals(n, Index, StringComparison.OrdinalIgnoreCase)), CInt(Index))
                If i < 0 OrElse i >= Rs.Names.Length Then Throw New IndexOutOfRangeException("Item cannot be found in the collection: " & Index)
                Return New Field(Rs.Rows(Rs.Pos), i)
            End Get
        End Property
    End Class

    Public Class Recordset
        Friend Names As String()
        Friend Rows As List(Of Object())
        Friend Pos As Integer
        Private Conn As Connection

        ' Source is SQL text (with ActiveConnection) or a Command that carries its connection.
        Public Sub Open(Source As Object, Optional ActiveConnection As Object = Nothing,
                        Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly,
                        Optional LockType As LockTypeEnum = LockTypeEnum.adLockOptimistic)
            If Rows IsNot Nothing AndAlso Conn.Db IsNot Nothing Then
                Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            End If
            Dim cmd As Command = TryCast(Source, Command)
            If cmd Is Nothing Then cmd = New Command With {.ActiveConnection = ActiveConnection, .CommandText = Source}
            Conn = cmd.ActiveConnection
            Using c As SqliteCommand = Conn.Db.CreateCommand()
                ' Jet accepts "DELETE * FROM"; SQLite wants "DELETE FROM".
                c.CommandText = Regex.Replace(cmd.CommandText, "^\s*DELETE\s*\*\s*FROM", "DELETE FROM", RegexOptions.IgnoreCase)
                For Each p As Parameter In cmd.Parameters
                    ' Only the value is bound, and the parameter's type, size and direction are
                    ' ignored. This differs from ADO, which applies the declared adVarWChar type
                    ' and size.
                    c.Parameters.Add(New SqliteParameter With {.Value = p.Value})
                Next
                Using r As SqliteDataReader = c.ExecuteReader()
                    Names = Enumerable.Range(0, r.FieldCount).Select(Function(i) r.GetName(i)).ToArray()
                    Rows = New List(Of Object())
                    While r.Read()
                        Dim v(r.FieldCount - 1) As Object
                        r.GetValues(v)
                        Rows.Add(v)
                    End While
                End Using
            End Using
            Pos = 0
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Pos >= Rows.Count
            End Get
        End Property

        Public Sub MoveNext()
            ' Moving past the last row does not raise an error in this stub, whereas ADO raises an
            ' error when MoveNext is called with EOF already true.
            Pos += 1
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Public Sub Close()
            ' Only the rows are dropped here. Reading Fields afterwards fails with a
            ' null-reference error, unlike ADO's closed-object error.
            Rows = Nothing
        End Sub
    End Class

End Namespace
