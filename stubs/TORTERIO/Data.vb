' Stand-ins for the host program's data layer: the property value that the data collector hands out,
' the project's database connection (a SQLite file through Mono.Data.Sqlite) and its insert helper.
Imports Mono.Data.Sqlite

Namespace TORTERIO

    Public Class PropertyValue
        Public Sub New(name As String, value As Object, displayName As String, category As String, categoryDisplayName As String, typeName As String)
            Me.Name = name
            Me.Value = value
            Me.DisplayName = displayName
            Me.Category = category
            Me.CategoryDisplayName = categoryDisplayName
            Me.DataType = Type.GetType(typeName, False, True)
        End Sub
        Public Property Name As String
        Public ReadOnly Property PropertyName As String
            Get
                Return Name
            End Get
        End Property
        Public Property DisplayName As String
        Public Property Category As String
        Public Property CategoryDisplayName As String
        Public Property Value As Object
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property Color As Color
        Public Property HatchStyle As Integer = -1
        Public Property DataType As Type
        Public ReadOnly Property PropertyType As Type
            Get
                Return DataType
            End Get
        End Property
    End Class

    Namespace XMLStructure
        ''' <summary>The project's database: a SQLite file.</summary>
        Public Class TORTERIODataSource
            Private ReadOnly m_ConnectionString As String

            Public Sub New(databaseFile As String)
                m_ConnectionString = "Data Source=" & databaseFile
            End Sub

            Public Function RunQuery(sql As String) As DataTable
                Using con As New SqliteConnection(m_ConnectionString), adapter As New SqliteDataAdapter(sql, con)
                    Dim dt As New DataTable
                    adapter.Fill(dt)
                    Return dt
                End Using
            End Function

            Public Function ExcecuteNonQuery(sql As String, ParamArray parameters As KeyValuePair(Of String, Object)()) As Integer
                Using con As New SqliteConnection(m_ConnectionString)
                    con.Open()
                    Using cmd As New SqliteCommand(sql, con)
                        For Each p In parameters
                            cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
                        Next
                        Return cmd.ExecuteNonQuery()
                    End Using
                End Using
            End Function
        End Class

        Public Class XMLProject
            Public Shared Property ActiveProject As New XMLProject
            Public Property DefaultDataSource As TORTERIODataSource
        End Class
    End Namespace

    Namespace BLL
        Public Class DataParameter
            Public Property Name As String
            Public Property Value As Object
        End Class

        ''' <summary>Collects named values and inserts them as one row with a parameterised INSERT.</summary>
        Public Class InsertUpateManager
            Private ReadOnly m_DataSource As XMLStructure.TORTERIODataSource
            Private ReadOnly m_Table As String
            Public ReadOnly Property DataParameters As New Dictionary(Of String, DataParameter)

            Public Sub New(ds As XMLStructure.TORTERIODataSource, table As String)
                m_DataSource = ds
                m_Table = table
            End Sub

            Public Sub AddDataParameter(name As String, value As Object)
                DataParameters.Add(name.ToLower(), New DataParameter With {.Name = name, .Value = value})
            End Sub

            Public Function PerformInsert() As Integer
                Dim names = DataParameters.Values.Select(Function(p) p.Name).ToList()
                Dim sql = "INSERT INTO " & m_Table & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", names.Select(Function(n) "@" & n)) & ")"
                Return m_DataSource.ExcecuteNonQuery(sql, DataParameters.Values.Select(Function(p) New KeyValuePair(Of String, Object)("@" & p.Name, p.Value)).ToArray())
            End Function
        End Class
    End Namespace
End Namespace
