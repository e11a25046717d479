Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel


''' <summary>
''' Defines an improved GridView with extended features
''' such as an automatically generated checkbox column.
''' </summary>
Public Class cMyGridView
    Inherits GridView

    ''' <summary>
    ''' This delegate hides System.EventHandler within this class.
    ''' </summary>
    Public Delegate Sub EventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' event raised when the server is notified about a check on a checkbox.
    ''' </summary>
    Public Event OnCheckChanged As EventHandler

    'NOTE: the path to the script file must refer to the .js file
    Private Const HOTGRIDVIEW_JS As String = "MyASP.MyControl.HotGridView.js"
    ''' <summary>
    ''' This is replaced on every read of SelectedIndices, so each read rescans the rows.
    ''' </summary>
    Private cachedSelectedIndices As ArrayList

    'HTML markup built for generating the columns automatically
    Const CheckBoxColumHeaderTemplate As String = _
            "<input type='checkbox' hidefocus='true' id='{0}' name='{0}' {1} " & _
            "onclick='CheckAll(this)'>"

    'defines the naming of the header checkbox in the column
    Const CheckBoxColumHeaderID As String = "{0}_HeaderButton"


    ''' <summary>
    ''' Gets or sets a value whether a checkbox column is generated automatically
    ''' </summary>
    <DefaultValue(False)> _
    <Description("Whether a checkbox column is generated automatically at runtime")> _
    <Category("Behavior")> _
    Public Property AutoGenerateCheckBoxColumn() As Boolean
        Get
            Dim autoGenerate As Object = Me.ViewState("AutoGenerateCheckBoxColumn")
            ' An unset ViewState entry yields False, matching the DefaultValue attribute.
            If (autoGenerate Is Nothing) Then Return False
            Return CBool(autoGenerate)
        End Get
        Set(ByVal value As Boolean)
            Me.ViewState("AutoGenerateCheckBoxColumn") = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets a value that represents the index at which the checkbox
    ''' column is inserted
    ''' </summary>
    <DefaultValue(0)> _
    <Description("Indicates the 0-based position of the checkbox column")> _
    <Category("Behavior")> _
    Public Property CheckBoxColumnIndex() As Integer
        Get
            Dim index As Object = Me.ViewState("CheckBoxColumnIndex")
            If index Is Nothing Then Return 0
            Return CInt(index)
        End Get
        Set(ByVal value As Integer)
            ' Negative values are stored as 0.
            Me.ViewState("CheckBoxColumnIndex") = IIf(value < 0, 0, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets the array of the selected indices.
    ''' </summary>
    Friend Overridable ReadOnly Property SelectedIndices() As ArrayList
        Get
            ' create a new arraylist and fill it
            ' with the selected indices
            cachedSelectedIndices = New ArrayList()

            Dim cnt As Integer
            For cnt = 0 To Me.Rows.Count - 1
                ' DirectCast throws if a control with this ID exists but is not a CheckBox.
                Dim chk As CheckBox = DirectCast( _
                    Me.Rows(cnt).FindControl("CheckBoxButton"), CheckBox)

                'the checkbox column has not been created
                If chk Is Nothing Then
                    ' The scan stops at the first row without the checkbox, so an empty list
                    ' means either nothing is ticked or the column was never generated.
                    Return cachedSelectedIndices
                End If

                If chk.Checked Then
                    ' Indices are positions within Rows, the rows currently rendered, not
                    ' indices into the data source.
                    cachedSelectedIndices.Add(cnt)
                End If
            Next cnt

            Return cachedSelectedIndices
        End Get
    End Property


    ''' <summary>
    ''' Gets the array of the selected indices.
    ''' </summary>
    Public Overridable Function GetSelectedIndices() As Integer()
        ' ToArray with Integer works because only Integer row positions are added.
        Return DirectCast(SelectedIndices.ToArray(GetType(Integer)), Integer())
    End Function

    ''' <summary>
    ''' Override CreateColumns to add a checkbox column for every row
    ''' Derived classes can override AddCheckBoxColumn and replace the column
    ''' with any other object derived from DataControlField
    ''' </summary>
    Protected Overrides Function CreateColumns(ByVal dataSource As PagedDataSource, _
                    ByVal useDataSource As Boolean) As ICollection
        'base CreateColumns
        Dim baseColumns As ICollection = MyBase.CreateColumns(dataSource, useDataSource)

        'Exit if there's no need to add the column
        If Not Me.AutoGenerateCheckBoxColumn Then
            Return baseColumns
        End If

        'add the checkbox column to the grid
        Dim arr As ArrayList = Me.AddCheckBoxColumn(baseColumns)

        Return arr
    End Function 'CreateColumns


    ''' <summary>
    ''' Overrides the onLoad event.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        'let the base OnLoad run
        MyBase.OnLoad(e)
    End Sub


    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Page.ClientScript.RegisterClientScriptResource(GetType(cMyGridView), HOTGRIDVIEW_JS)
    End Sub


    ''' <summary>
    ''' Helper event handler used when any of the checkboxes changes
    ''' it raises automatically the event for the parent
    ''' </summary>
    Private Sub ManageCheck(ByVal sender As Object, ByVal e As EventArgs)
        'just retrigger it
        RaiseEvent OnCheckChanged(sender, e)
    End Sub 'ManageCheck


    ''' <summary>
    ''' Helper function that appends a checkbox column to any grid
    ''' </summary>
    Protected Overridable Function AddCheckBoxColumn(ByVal columnList As ICollection) As ArrayList
        'convert the collection to Array so you can access items by index
        Dim arr As New ArrayList(columnList)

        ' If any step before insertion fails, the base columns are returned without the
        ' checkbox column.
        Try
            'create the template for the first header
            Dim templateText As String = String.Empty

            'field received by server to build the header
            Dim chkBoxBtnID As String = _
                    String.Format(CheckBoxColumHeaderID, Me.ClientID)

            ' Page.Request is only read at runtime because no request is served in design
            ' mode.
            If Not Me.DesignMode Then
                'check if this is a postback and the value of the checkbox
                Dim val As Object = Me.Page.Request(chkBoxBtnID)
                ' A browser posts a checkbox only when it is ticked, so a present value means
                ' the header box was ticked on the previous request.
                If Not val Is Nothing Then
                    templateText = "checked='checked'"
                End If
            End If

            'create the InputCheckBoxField and set its basic fields
            Dim field As New InputCheckBoxField()
            field.HeaderText = String.Format(CheckBoxColumHeaderTemplate, chkBoxBtnID, templateText)
            field.ReadOnly = True

            'assign the event handler for CheckBoxButton
            AddHandler field.CheckChanged, AddressOf ManageCheck

            'append or insert the new column
            If CheckBoxColumnIndex > (arr.Count) Then
                arr.Add(field)
                CheckBoxColumnIndex = arr.Count - 1
            Else
                arr.Insert(CheckBoxColumnIndex, field)
            End If
        Catch ex As Exception

        End Try

        'return the array
        Return arr
    End Function


    'return the style for every row
    Protected Overridable Function GetRowStyleFromState(ByVal state As System.Web.UI.WebControls.DataControlRowState) As TableItemStyle
        ' The state is a flags value, so a combined state such as Alternate Or Edit (1 Or 4 =
        ' 5) matches no case and gets RowStyle; only a single pure state picks its own style.
        Select Case (state)
            Case DataControlRowState.Alternate
                Return AlternatingRowStyle

            Case DataControlRowState.Edit
                Return EditRowStyle

            Case DataControlRowState.Selected
                Return SelectedRowStyle

            Case Else
                Return RowStyle
        End Select
    End Function 'GetRowStyleFromState


End Class 'cMyGridView
