' Stand-in for the business layer of the MicroFour.StrataFrame application framework, which no
' registry serves: only the members that the project's business objects use. A business object
' fills its DataTable through System.Data.SqlClient from the connection string that the program's
' start puts into DataSources under the object's Database name.
Imports System.ComponentModel
Imports System.Data.SqlClient

Namespace MicroFour.StrataFrame.Business

    <Serializable()> _
    Public Class BusinessLayer
        Inherits Component

        ''' <summary>Connection strings by Database name; the program's start fills it.</summary>
        Public Shared ReadOnly DataSources As New Dictionary(Of String, String)

        Private _table As DataTable
        Private _index As Integer

        ''' <summary>
        ''' Neither event is raised anywhere in this stub. StrataFrame raises them when it checks
        ''' rules and when it adds a new row.
        ''' </summary>
        Public Event CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs)
        Public Event SetDefaultValues()

        Public Sub New()
        End Sub

        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        End Sub

        Public Overridable Property RequiredFields As RequiredFieldsCollection
        Public Overridable Property ParentRelationship As IBusinessParentRelationship
        Public Property ParentContainer As ContainerControl
        Public Property SynchronizingObject As ISynchronizeInvoke
        Protected Overridable ReadOnly Property AllFieldNames As String = "*"
        Public Overridable ReadOnly Property Database As String = ""
        Public Overridable ReadOnly Property PrimaryKeyFields As String()
        Public Overridable ReadOnly Property TableName As String
        Public Overridable ReadOnly Property TableSchema As String
        Public Overridable ReadOnly Property AllFieldsList As List(Of String)
        Public Overridable ReadOnly Property FieldDbTypes As Dictionary(Of String, DbType)
        Public Overridable ReadOnly Property FieldEnums As BusinessLayerFieldEnumDictionary
        Public Overridable ReadOnly Property FieldLengths As Dictionary(Of String, Integer)
        Public Overridable ReadOnly Property FieldNativeDbTypes As Dictionary(Of String, Integer)
        Public Overridable ReadOnly Property FieldPermissionKeys As Dictionary(Of String, String)
        Protected Overridable ReadOnly Property AreCustomDescriptorsEvaluated As Boolean
        Protected Overridable ReadOnly Property PropertyDescriptors As PropertyDescriptorDictionary

        Protected Overridable Function CreateTableSchema() As DataColumn()
            Return New DataColumn() {}
        End Function

        Public Overridable Function GetFieldEnumType() As Type
            Return Nothing
        End Function

        Protected Overridable Function CreateNewFieldSecurityEventArgs(ByVal Field As [Enum], ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
            Return New CheckFieldSecurityEventArgsBase()
        End Function

        Protected Overridable Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        End Sub

        Protected Overridable Function GetCustomBindablePropertyDescriptors() As FieldPropertyDescriptor()
            Return New FieldPropertyDescriptor() {}
        End Function

        Protected Sub AddBrokenRule(ByVal Field As [Enum], ByVal ErrorMessage As String)
            AddBrokenRule(Field.ToString(), ErrorMessage)
        End Sub

        ''' <summary>Rules are declared by the business objects but never checked: no job saves a row.</summary>
        Protected Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        End Sub

        Protected Sub AddBrokenRuleByKey(ByVal Field As [Enum], ByVal ErrorMessageKey As String)
            AddBrokenRule(Field.ToString(), ErrorMessageKey)
        End Sub

        Protected Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
            AddBrokenRule(FieldName, ErrorMessageKey)
        End Sub

        ''' <summary>The rows, with the columns of CreateTableSchema.</summary>
        Public ReadOnly Property CurrentDataTable As DataTable
            Get
                If _table Is Nothing Then
                    _table = New DataTable(TableName)
                    _table.Columns.AddRange(CreateTableSchema())
                End If
                Return _table
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return CurrentDataTable.Rows.Count
            End Get
        End Property

        Public ReadOnly Property CurrentRow As DataRow
            Get
                Return CurrentDataTable.DefaultView(_index).Row
            End Get
        End Property

        ''' <summary>The order in which MoveFirst and MoveNext walk the rows.</summary>
        Public Property Sort As String
            Get
                Return CurrentDataTable.DefaultView.Sort
            End Get
            Set(ByVal value As String)
                CurrentDataTable.DefaultView.Sort = value
                _index = 0
            End Set
        End Property

        Public Function MoveFirst() As Boolean
            _index = 0
            Return Count > 0
        End Function

        Public Function MoveNext() As Boolean
            If _index + 1 >= Count Then Return False
            _index += 1
            Return True
        End Function

        Protected Sub FillDataTable(ByVal sql As String)
            FillDataTable(New SqlCommand(sql))
        End Sub

        Public Sub FillByPrimaryKey(ByVal ParamArray values() As Object)
            Dim cmd As New SqlCommand()
            Dim conditions As New List(Of String)
            For i As Integer = 0 To PrimaryKeyFields.Length - 1
                conditions.Add("[" & PrimaryKeyFields(i) & "] = @pk" & i)
                cmd.Parameters.AddWithValue("@pk" & i, values(i))
            Next
            cmd.CommandText = "SELECT " & AllFieldNames & " FROM [" & TableName & "] WHERE " & String.Join(" AND ", conditions)
            FillDataTable(cmd)
        End Sub

        Private Sub FillDataTable(ByVal cmd As SqlCommand)
            Using conn As New SqlConnection(DataSources(Database)), adapter As New SqlDataAdapter(cmd)
                cmd.Connection = conn
                CurrentDataTable.Clear()
                adapter.Fill(_table)
            End Using
            _index = 0
        End Sub
    End Class

    Public Class RequiredFieldsCollection
        Inherits List(Of String)
    End Class

    Public Interface IBusinessParentRelationship
    End Interface

    Public Class BusinessLayerFieldEnumDictionary
        Inherits Dictionary(Of String, [Enum])
        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub
    End Class

    Public Class PropertyDescriptorDictionary
        Inherits Dictionary(Of String, PropertyDescriptor)
        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub
    End Class

    ''' <summary>A bindable property of a business object.</summary>
    Public MustInherit Class FieldPropertyDescriptor
        Inherits PropertyDescriptor
        Private ReadOnly _type As Type

        Protected Sub New(ByVal name As String, ByVal fieldType As Type)
            MyBase.New(name, Nothing)
            _type = fieldType
        End Sub

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return _type
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public MustInherit Class FieldPropertyDescriptor(Of T)
        Inherits FieldPropertyDescriptor
        Public ReadOnly Property Field As T

        Protected Sub New(ByVal fieldEnum As T, ByVal fieldType As Type)
            MyBase.New(fieldEnum.ToString(), fieldType)
            Field = fieldEnum
        End Sub
    End Class

    ''' <summary>A bindable property read and written through reflection.</summary>
    Public Class ReflectionPropertyDescriptor
        Inherits FieldPropertyDescriptor
        Private ReadOnly _componentType As Type

        Public Sub New(ByVal name As String, ByVal componentType As Type)
            MyBase.New(name, componentType.GetProperty(name).PropertyType)
            _componentType = componentType
        End Sub

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return _componentType
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return _componentType.GetProperty(Name).GetValue(component, Nothing)
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            _componentType.GetProperty(Name).SetValue(component, value, Nothing)
        End Sub
    End Class

    Public Class CheckFieldSecurityEventArgsBase
        Inherits EventArgs
    End Class

    Public Class CheckFieldSecurityEventArgs(Of T)
        Inherits CheckFieldSecurityEventArgsBase
        Public Sub New(ByVal Field As [Enum], ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As Security.PermissionInfo)
        End Sub
    End Class

    Public Class CheckRulesEventArgs
        Inherits EventArgs
    End Class

    Public Class BusinessLayerException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace

Namespace MicroFour.StrataFrame.Security
    Public Class PermissionInfo
    End Class
End Namespace
