' Stand-in for the Windows Forms controls of the MicroFour.StrataFrame application framework, which
' no registry serves: only the members that the project's forms use.
Imports MicroFour.StrataFrame.Business

Namespace MicroFour.StrataFrame.UI

    Public Enum ListViewColumnPopulationType
        PopulateFieldName
    End Enum

    ''' <summary>How a ListView fills itself from a business object.</summary>
    Public Class ListViewPopulationSettings
        Public Property BusinessObjectType As String
        Public Property DisplayFieldNames As New List(Of String)
        Public Property DropDownFormatString As String
        Public Property FormatColumns As New List(Of ListViewPopulationColumn)
        Public Property FormatString As String
        ''' <summary>"Method;": the business object's method that fills it.</summary>
        Public Property MethodToExecute As String
        Public Property ValueMember As String
    End Class

    ''' <summary>One column of the list: FormatString over the DisplayFieldNames values.</summary>
    Public Class ListViewPopulationColumn
        Public Property FormatString As String
        Public Property PopulationType As ListViewColumnPopulationType
    End Class
End Namespace

Namespace MicroFour.StrataFrame.UI.Windows.Forms

    Public Class StandardForm
        Inherits Form
        ''' <summary>
        ''' These values are only stored. This form never saves, deletes or checks rules, so nothing
        ''' shows them, unlike StrataFrame's form, which uses them in its save, delete and
        ''' broken-rule prompts.
        ''' </summary>
        Public Property AutoDeleteMessage As String
        Public Property AutoDeleteTitle As String
        Public Property AutoSaveChangesMessage As String
        Public Property AutoSaveChangesTitle As String
        Public Property BrokenRulesAlertText As String
        Public Property BrokenRulesAlertTextAdditionalRows As String
        Public Property BrokenRulesAlertTitle As String
        Public Property ErrorProviderRequiredFieldDesc As String
        Public Property PrimaryBusinessObject As BusinessLayer
    End Class

    Public Class Button
        Inherits System.Windows.Forms.Button
        Public Property ParentContainer As ContainerControl
    End Class

    ''' <summary>A list that fills itself from PopulationDataSourceSettings when its form loads.</summary>
    Public Class ListView
        Inherits System.Windows.Forms.ListView
        Private _parentContainer As ContainerControl

        Public Property PopulationDataSourceSettings As New ListViewPopulationSettings

        Public Property ParentContainer As ContainerControl
            Get
                Return _parentContainer
            End Get
            Set(ByVal value As ContainerControl)
                _parentContainer = value
                If TypeOf value Is Form Then AddHandler CType(value, Form).Load, Sub() Populate()
            End Set
        End Property

        Private Sub Populate()
            Dim settings = PopulationDataSourceSettings
            Dim boType = AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(settings.BusinessObjectType)).First(Function(t) t IsNot Nothing)
            Dim bo As BusinessLayer = Activator.CreateInstance(boType)
            CallByName(bo, settings.MethodToExecute.Split(";"c)(0), CallType.Method)
            Items.Clear()
            If bo.MoveFirst() Then
                Do
                    Dim values = settings.DisplayFieldNames.Select(Function(name) CallByName(bo, name, CallType.Get)).ToArray()
                    Dim item As New ListViewItem(settings.FormatColumns.Select(Function(c) String.Format(c.FormatString, values)).ToArray())
                    item.Tag = CallByName(bo, settings.ValueMember, CallType.Get)
                    Items.Add(item)
                Loop While bo.MoveNext()
            End If
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Property)> _
    Public Class BusinessFieldDisplayInEditorAttribute
        Inherits Attribute
    End Class
End Namespace
