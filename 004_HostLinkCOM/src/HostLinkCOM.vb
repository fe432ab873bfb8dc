' Exposes a Windows Forms user control to COM as an ActiveX control that hosts a single inner
' control, HostLink_1, and gives COM clients a flattened view of it. Events raised by HostLink_1
' are re-raised under COM-friendly names, with this control as the sender and unsigned tag ids
' converted to Integer. Properties forward to HostLink_1, and most setters drop negative input
' before converting to unsigned types. Because the control lives inside its container's message
' loop, WndProc and ValidationHandler raise Enter, Leave, Validating and Validated themselves. The
' Load handler of HostLink_1 resets three of its settings, so values assigned before that load are
' overwritten.
Imports System.Runtime.InteropServices
Imports HostLink
<ComClass(HostLinkCOM.ClassId, HostLinkCOM.InterfaceId, HostLinkCOM.EventsId)> _
Public Partial Class HostLinkCOM

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    ' If you need to recreate them, use Tools->Create GUID.
    Public Const ClassId As String = "af3fa78f-fdb2-45b9-950c-1e082fdff5fc"
    ''' <summary>
    ''' ComClass turns the public members into the default COM interface identified by InterfaceId,
    ''' and turns the declared events into the source interface identified by EventsId.
    ''' </summary>
    Public Const InterfaceId As String = "af4d64bb-57cb-4904-82af-71d430d4bb78"
    Public Const EventsId As String = "df330211-b947-40cd-84db-b37c6d49bfd1"
#End Region

#Region "COM Registration"
    ' These routines perform the additional COM registration needed by ActiveX controls.
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ' Runs when the assembly is registered for COM, and receives the type being registered.
        ComRegistration.RegisterControl(t)
    End Sub

    ''' <summary>
    ''' The counterpart of Register, run when the assembly is unregistered.
    ''' </summary>
    <ComUnregisterFunction()> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent, so every child control, HostLink_1 included, already
        ' exists by the time it is called.
        OnCreateControl()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Control Helpers"

    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' The COM Click event has no arguments, so the sender and EventArgs are dropped here.
        RaiseEvent Click()
    End Sub


    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        ' The .NET DoubleClick is surfaced to COM under the name DblClick.
        RaiseEvent DblClick()
    End Sub

#End Region

#Region "Implement IHostLinkCOM members"
    ''' <summary>
    ''' Shadows hides the inherited Click event so that this parameterless version is the one
    ''' published on the COM event interface.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    ''' <summary>
    ''' Visible and Enabled shadow the base properties only to place them on the COM interface; both
    ''' read and write the base value unchanged.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    Public Property ForegroundColor() As Integer
        Get
            ' COM clients exchange colours as OLE colour integers, so the helper converts in each
            ' direction and the Color value stays inside the control.
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            ' Always reports no image, because the setter below never keeps one.
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' msgbox is called to get a more consistent look between
            ' inproc and outofproc components.
            If Not value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", _
                    MsgBoxStyle.Information)
            End If
            ' The base image is cleared even after the message box is shown, so a non-null value
            ' never takes effect.
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        ' Only forwards to the base implementation.
        MyBase.Refresh()
    End Sub

#End Region

#Region "Focus and Validation"

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The standard Application.Run message loop in a VB.Net winforms application is smart
        ' enough to call PreProcessMessage on the Top level form so you get the (tab/arrow key)
        ' magic behaviors provided by IsInputKey, Validation, ProcessCmdKey.
        ' A VB6 ActiveX control sits inside the containers message loop so we have to emulate the
        ' message loop functionality found in Application.Run.  
        Const WM_SETFOCUS As Integer = 7
        Const WM_PARENTNOTIFY As Integer = 528
        ' We want to respond to focus messages but they arent reliable.
        ' this is a bottom of the message loop fallback.
        If m.Msg = WM_SETFOCUS Then
            ' Enter is raised on every set-focus message, so handlers may see it more than once
            ' for a single focus change.
            Me.OnEnter(New System.EventArgs())
        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204) Then
            If Not Me.ContainsFocus Then
                ' The ContainsFocus check stops a click inside a child from raising Enter again
                ' while focus is already within this control.
                Me.OnEnter(New System.EventArgs())
            End If
        ElseIf m.Msg = 2 AndAlso (Not Me.IsDisposed) AndAlso (Me.Disposing = False) Then
            ' we want to handle dispose so form.dispose works.
            Me.Dispose()
        End If

        ' The base handler still runs for every message, including the one that has just disposed
        ' the control.
        MyBase.WndProc(m)

    End Sub


    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child added to this control gets ValidationHandler wired through the helper. The
        ' Handles clause is attached when the object is constructed, so children added in
        ' InitializeComponent pass through here as well.
        ActiveXControlHelpers.WireUpHandlers(e.Control, New System.EventHandler(AddressOf Me.ValidationHandler))
    End Sub

    ''' <summary>
    ''' Stands in for the Leave and validation sequence that Application.Run would provide. Nothing
    ''' happens while focus is still inside the control. Otherwise Leave is raised, then Validating
    ''' runs when CausesValidation is set. A cancelled Validating sends focus back to the active
    ''' child and skips Validated. If there is no active child, Validated is raised even though
    ''' Validating was cancelled.
    ''' </summary>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If ContainsFocus Then Return ' don't validate when the control gets initial focus.
        MyBase.OnLeave(e)
        If MyBase.CausesValidation Then
            Dim eventargs As New System.ComponentModel.CancelEventArgs
            MyBase.OnValidating(eventargs)
            If eventargs.Cancel AndAlso MyBase.ActiveControl IsNot Nothing Then
                MyBase.ActiveControl.Focus()
            Else
                MyBase.OnValidated(e)
            End If
        End If
    End Sub

#End Region

End Class

Partial Public Class HostLinkCOM

#Region "Windows Form Designer and Events"

    Private Sub HostLink_1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HostLink_1.Load

        ' These assignments run on every Load of HostLink_1 and replace any AutoStart_, FileName_
        ' or Connection_ values a client set earlier.
        HostLink_1.AutoStart_ = False
        HostLink_1.FileName_ = ""
        HostLink_1.Connection_ = False
        'Default state of HostLink_1.Connection is false.
        'this needs to be changed at the time of running

    End Sub

#End Region

#Region "HostLink_Class_Props"
    'The Properites of the HostLink class which operates as an interface object with other components of 
    'the HostLink control.

    Public Shadows Event MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' Like MouseDown, these shadow the inherited events so the COM event interface carries
    ''' versions with a sender and argument pair.
    ''' </summary>
    Public Shadows Event MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    ''' <summary>
    ''' The events ending in "com" are COM-facing copies of HostLink_1's events. TagId is declared
    ''' Int32 because the handlers below convert the inner unsigned ids.
    ''' </summary>
    Public Event Connectedcom(ByVal sender As System.Object, ByVal Status As System.Boolean)
    Public Event ReadValuecom(ByVal sender As System.Object, ByVal TagId As System.Int32, ByVal Value As System.String)
    Public Event ReadErrcom(ByVal sender As System.Object, ByVal TagId As System.Int32)
    Public Event SetErrcom(ByVal sender As System.Object, ByVal TagId As System.Int32)
    Public Event TimeOutcom(ByVal sender As System.Object, ByVal StationName As System.String)
    Public Event GenericErrcom(ByVal sender As System.Object, ByVal Message As System.String)

#End Region

#Region "HostLink_Member_Enventhandlers"


    Private Sub HostLink_1_GenericErr_(ByVal sender As Object, ByVal Message As String) Handles HostLink_1.GenericErr_
        ' Every relay below passes Me rather than the inner sender, so COM clients always see this
        ' control as the source.
        RaiseEvent GenericErrcom(Me, Message)
    End Sub

    Private Sub HostLink_1_SetErr_(ByVal sender As Object, ByVal TagId As UInteger) Handles HostLink_1.SetErr_
        ' CInt is a checked conversion, so a tag id above Integer.MaxValue throws
        ' OverflowException here instead of reaching the client.
        RaiseEvent SetErrcom(Me, CInt(TagId))
    End Sub
    Private Sub HostLink_1_ReadErr_(ByVal sender As Object, ByVal TagId As UInteger) Handles HostLink_1.ReadErr_
        RaiseEvent ReadErrcom(Me, CInt(TagId))
    End Sub
    Private Sub HostLink_1_ReadValue_(ByVal sender As Object, ByVal TagId As UInteger, ByVal Value As String) Handles HostLink_1.ReadValue_
        RaiseEvent ReadValuecom(Me, CInt(TagId), Value)
    End Sub
    Private Sub HostLink_1_Connected_(ByVal sender As Object, ByVal Status As Boolean) Handles HostLink_1.Connected_
        RaiseEvent Connectedcom(Me, Status)
    End Sub
    Private Sub HostLink_1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles HostLink_1.KeyDown
        ' The keyboard and mouse relays pass the original event-args object through unchanged.
        RaiseEvent KeyDown(Me, e)
    End Sub
    Private Sub HostLink_1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles HostLink_1.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub
    Private Sub HostLink_1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles HostLink_1.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub
    Private Sub HostLink_1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles HostLink_1.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub
    Private Sub HostLink_1_TimeOut_(ByVal sender As Object, ByVal StationName As String) Handles HostLink_1.TimeOut_
        RaiseEvent TimeOutcom(Me, StationName)
    End Sub
#End Region

#Region "HostLink_Member_Datatypes"
    'The following members are just the reflections of the public and Shared members from HostLink_ Class

    Public Property AutoStart_() As Boolean
        Get
            ' Like the other members in this region, this property reads and writes HostLink_1
            ' directly and keeps no state of its own.
            Return HostLink_1.AutoStart_
        End Get
        Set(ByVal value As Boolean)
            HostLink_1.AutoStart_ = value
        End Set
    End Property
    Public Property FileName_() As String
        Get
            Return HostLink_1.FileName_
        End Get
        Set(ByVal value As String)
            HostLink_1.FileName_ = value
        End Set
    End Property
    Public Property Connection_() As Boolean
        Get
            Return HostLink_1.Connection_
        End Get
        Set(ByVal Status As Boolean)
            ' Setting this at run time changes the state that the Load handler forced to False.
            HostLink_1.Connection_ = Status
        End Set
    End Property

    Public Property Value_(ByVal TagId As Integer) As String
        Get
            ' The getter has no sign check: Value_(-1) throws OverflowException in CUInt, while
            ' assigning Value_(-1) = "x" is ignored without error.
            Return HostLink_1.Value_(CUInt(TagId))
        End Get
        Set(ByVal value As String)
            If TagId >= 0 Then
                HostLink_1.Value_(CUInt(TagId)) = value
            End If
        End Set
    End Property
    Public Property Licence_(ByVal LicenceOwner As String) As String
        Get
            ' Indexed by the owner string, which is passed through as given.
            Return HostLink_1.Licence_(LicenceOwner)
        End Get
        Set(ByVal value As String)
            HostLink_1.Licence_(LicenceOwner) = value
        End Set
    End Property
    Public Property LoadSettings_() As String
        Get
            Return HostLink_1.LoadSettings_
        End Get
        Set(ByVal value As String)
            ' Settings go in as one string through this property, and SaveSettings_ below forwards
            ' its string argument the same way.
            HostLink_1.LoadSettings_ = value
        End Set
    End Property
    Public Sub SaveSettings_(ByVal value As String)
        HostLink_1.SaveSettings_(value)
    End Sub
    Public Property Connect_() As Boolean
        Get
            Return HostLink_1.Connect_
        End Get
        Set(ByVal value As Boolean)
            HostLink_1.Connect_ = value
        End Set
    End Property
    Public Property PcBaudrate_() As Integer
        Get
            ' CInt is checked, so an inner value above Integer.MaxValue throws on read.
            Return CInt(HostLink_1.PcBaudrate_)
        End Get
        Set(ByVal value As Integer)
            ' A negative rate such as -1 is ignored, while 9600 is converted with CUInt and
            ' stored.
            If value >= 0 Then
                HostLink_1.PcBaudrate_ = CUInt(value)
            End If
        End Set
    End Property
    Public Property ComPort_() As String
        Get
            Return HostLink_1.ComPort_
        End Get
        Set(ByVal value As String)
            HostLink_1.ComPort_ = value
        End Set
    End Property
    Public Property PcParity_() As String
        Get
            Return HostLink_1.PcParity_
        End Get
        Set(ByVal value As String)
            ' Val reads only a leading number and returns 0 when there is none, so "None" or "E"
            ' passes this check (0 >= 0) and only text starting with a negative number, such as
            ' "-1", is dropped.
            If Val(value) >= 0 Then
                HostLink_1.PcParity_ = value
            End If
        End Set
    End Property
    Public Property PcStopBit_() As Short
        Get
            Return CShort(HostLink_1.PcStopBit_)
        End Get
        Set(ByVal value As Short)
            ' Negative Short values are ignored, and every value from 0 to 32767 converts to
            ' UShort without loss.
            If Not value < 0 Then
                HostLink_1.PcStopBit_ = CUShort(value)
            End If
        End Set
    End Property
    Public Property PcDataBit_() As Short
        Get
            Return CShort(HostLink_1.PcDataBit_)
        End Get
        Set(ByVal value As Short)
            If Not value < 0 Then
                HostLink_1.PcDataBit_ = CUShort(value)
            End If
        End Set
    End Property
    Public Property PcFlowCon_() As String
        Get
            Return HostLink_1.PcFlowCon_
        End Get
        Set(ByVal value As String)
            HostLink_1.PcFlowCon_ = value
        End Set
    End Property
    Public Property PollTime_() As Integer
        Get
            Return HostLink_1.PollTime_
        End Get
        Set(ByVal value As Integer)
            If Not value < 0 Then
                ' CUShort is checked, so a value above 65535, for example 70000, passes the sign
                ' test and then throws OverflowException; TimeOutTime_ and GroupCycle_ behave the
                ' same way.
                HostLink_1.PollTime_ = CUShort(value)
            End If
        End Set
    End Property
    Public Property TimeOutTime_() As Integer
        Get
            Return HostLink_1.TimeOutTime_
        End Get
        Set(ByVal value As Integer)
            If value >= 0 Then
                HostLink_1.TimeOutTime_ = CUShort(value)
            End If
        End Set
    End Property
    Public Property StationAdress_(ByVal StationName As String) As Short
        Get
            ' Indexed by station name. An inner value above 32767 throws on read, because CShort
            ' is checked.
            Return CShort(HostLink_1.StationAdress_(StationName))
        End Get
        Set(ByVal value As Short)
            If Not value < 0 Then
                HostLink_1.StationAdress_(StationName) = CUShort(value)
            End If
        End Set
    End Property
    Public Property FailRepeatedQueries_(ByVal StationName As String) As Short
        Get
            ' Uses the same Short and UShort conversions and the same negative filter as
            ' StationAdress_.
            Return CShort(HostLink_1.FailRepeatedQueries_(StationName))
        End Get
        Set(ByVal value As Short)
            If Not value < 0 Then
                HostLink_1.FailRepeatedQueries_(StationName) = CUShort(value)
            End If
        End Set
    End Property

    'COM Library doesnt recognize generic types.And functions with arguments which 
    'have generic type declarations 
    Public Function TagList_() As Object
        ' The result is returned typed as Object, so COM clients receive it late-bound.
        Return HostLink_1.TagList_()
    End Function

    Public Function TagListErr_() As Object

        Return HostLink_1.TagListErr_()
    End Function

    Public Sub NotAvailableTagName(ByVal TagName As String)

        Dim wordarray As System.Array
        ' Callers must join tag names with the character of code 20: "A" & ChrW(20) & "B" yields
        ' two names, and a string without that character yields a one-element array.
        wordarray = TagName.Split(ChrW(20))

        HostLink_1.NotAvailableTagName(wordarray)

    End Sub

    Public Property GroupCycle_(ByVal GroupName As String) As Integer
        Get
            ' Indexed by group name. Only non-negative values up to 65535 can be written without
            ' an exception.
            Return HostLink_1.GroupCycle_(GroupName)
        End Get
        Set(ByVal value As Integer)
            If Not value < 0 Then
                HostLink_1.GroupCycle_(GroupName) = CUShort(value)
            End If
        End Set
    End Property

    Public Property FileMenu_() As Boolean
        Get
            ' This and the Boolean switches that follow are passed to HostLink_1 unchanged, with
            ' no checks.
            Return HostLink_1.FileMenu_
        End Get
        Set(ByVal value As Boolean)
            HostLink_1.FileMenu_ = value
        End Set
    End Property
    Public Property ConnectButton_() As Boolean
        Get
            Return HostLink_1.ConnectButton_
        End Get
        Set(ByVal value As Boolean)
            HostLink_1.ConnectButton_ = value
        End Set
    End Property
    Public Property ToolStrip_() As Boolean
        Get
            Return HostLink_1.ToolStrip_
        End Get
        Set(ByVal value As Boolean)
            HostLink_1.ToolStrip_ = value
        End Set
    End Property
    Public Property StatusStrip_() As Boolean
        Get
            Return HostLink_1.StatusStrip_
        End Get
        Set(ByVal value As Boolean)
            HostLink_1.StatusStrip_ = value
        End Set
    End Property
    Public Property TreeviewMenu_() As Boolean
        Get
            Return HostLink_1.TreeviewMenu_
        End Get
        Set(ByVal value As Boolean)
            HostLink_1.TreeviewMenu_ = value
        End Set
    End Property
    Public Property DataGridMenu_() As Boolean
        Get
            Return HostLink_1.DataGridMenu_
        End Get
        Set(ByVal value As Boolean)
            HostLink_1.DataGridMenu_ = value
        End Set
    End Property
#End Region

End Class
