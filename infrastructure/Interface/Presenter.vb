Imports Microsoft.Practices.CompositeUI

Namespace TALMEBEX.Infrastructure.Interface
    ''' <summary>
    ''' The base of the module's presenters. The WorkItem that builds the presenter injects
    ''' itself; the view attaches itself through View.
    ''' </summary>
    Public MustInherit Class Presenter(Of TView)
        Implements IDisposable

        Public Property View As TView

        <ServiceDependency()>
        Public Property WorkItem As WorkItem

        Private ReadOnly Property Shell As IShell
            Get
                Return WorkItem.Services.Get(Of IShell)()
            End Get
        End Property

        Public Overridable Sub OnViewReady()
        End Sub

        ''' <summary>Prepares the view to close, then takes it out of the host's workspace.</summary>
        Public Sub CloseView()
            PrepareToClose()
            If Shell IsNot Nothing Then Shell.Close(View)
        End Sub

        Protected Overridable Function Save() As Boolean
            Return True
        End Function

        Protected Overridable Sub PrepareToClose()
        End Sub

        ''' <summary>While the view is open the host shows a Save task that runs this presenter's Save.</summary>
        Public Sub AddSaveTask(name As String, text As String)
            If Shell IsNot Nothing Then Shell.SetSaveTask(text, AddressOf Save)
        End Sub

        Public Sub RemoveSaveTask()
            If Shell IsNot Nothing Then Shell.SetSaveTask(Nothing, Nothing)
        End Sub

        Public Sub ShowSystemMessage()
            If Shell IsNot Nothing Then Shell.ShowSystemMessage(True)
        End Sub

        Public Sub RemoveSystemMessage()
            If Shell IsNot Nothing Then Shell.ShowSystemMessage(False)
        End Sub

        ''' <summary>Wait cursor, and the view takes no input until UnLockMouse.</summary>
        Public Sub LockMouse()
            Cursor.Current = Cursors.WaitCursor
            Dim viewControl As System.Windows.Forms.Control = TryCast(View, System.Windows.Forms.Control)
            If viewControl IsNot Nothing Then viewControl.Enabled = False
        End Sub

        Public Sub UnLockMouse()
            Dim viewControl As System.Windows.Forms.Control = TryCast(View, System.Windows.Forms.Control)
            If viewControl IsNot Nothing Then viewControl.Enabled = True
            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>Leaves the WorkItem, so the presenter gets no more events.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If WorkItem IsNot Nothing Then WorkItem.Items.Remove(Me)
        End Sub
    End Class

    ''' <summary>What the host does for the views: its workspace, Save task and message pane.</summary>
    Public Interface IShell
        Sub Show(view As Object)
        Sub Close(view As Object)
        ''' <summary>Shows a Save task with the text that runs save; Nothing removes it.</summary>
        Sub SetSaveTask(text As String, save As Func(Of Boolean))
        Sub ShowSystemMessage(visible As Boolean)
    End Interface

    Public Class EventArgs(Of T)
        Inherits System.EventArgs

        Public Property Data As T

        Public Sub New(data As T)
            Me.Data = data
        End Sub
    End Class

    Public Class EventArgs(Of T1, T2)
        Inherits System.EventArgs

        Public ReadOnly Property First As T1
        Public ReadOnly Property Second As T2

        Public Sub New(first As T1, second As T2)
            Me.First = first
            Me.Second = second
        End Sub
    End Class

    Public Interface IUnitAccess
        ReadOnly Property CanAccess As Boolean
        ReadOnly Property CanEdit As Boolean
    End Interface

    ''' <summary>A validation result whose Message is an error-message number, with the values for its {0}.</summary>
    Public Class WICValidationResult
        Inherits Microsoft.Practices.EnterpriseLibrary.Validation.ValidationResult

        Public ReadOnly Property Parameters As Object()

        Public Sub New(messageNumber As Integer, key As String, ParamArray parameters As Object())
            MyBase.New(messageNumber.ToString(), key)
            Me.Parameters = parameters
        End Sub
    End Class

    ''' <summary>The property must hold a value that is not blank; else the message number is reported with the field's label.</summary>
    Public Class WICRequiredValidatorAttribute
        Inherits Microsoft.Practices.EnterpriseLibrary.Validation.Validators.ValidatorAttribute

        Public ReadOnly Property MessageNumber As Integer
        Public ReadOnly Property Label As String

        Public Sub New(messageNumber As Integer, label As String)
            Me.MessageNumber = messageNumber
            Me.Label = label
        End Sub

        Public Overrides Function Validate(value As Object, key As String) As Microsoft.Practices.EnterpriseLibrary.Validation.ValidationResult
            If value IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(value.ToString()) Then Return Nothing
            Return New WICValidationResult(MessageNumber, key, Label)
        End Function
    End Class
End Namespace

Namespace TALMEBEX.Infrastructure.Interface.Constants
    ''' <summary>The views that the host's navigation asks the module to show.</summary>
    Public Class CommandNames
        Public Const SearchUsers As String = "Search Users"
        Public Const NewUser As String = "New User"
        Public Const UserProperties As String = "User Properties"
        Public Const UserClinicPermissions As String = "User Clinic Permissions"
    End Class

    Public Class EventTopicNames
        Public Const ShowView As String = "ShowView"
        Public Const SetNewUserID As String = "Set New User ID"
        Public Const UserDetails As String = "User Details"
        Public Const CloseYourView As String = "CloseYourView"
        Public Const Close As String = "Close"
        Public Const ToggleTreeviewNode As String = "Toggle Treeview Node"
        Public Const ShowMessages As String = "ShowMessages"
        Public Const StatusUpdate As String = "StatusUpdate"
    End Class

    Public Class UIExtensionSiteNames
    End Class

    Public Class WorkspaceNames
    End Class
End Namespace
