' Declares, as one part of the partial MainForm class, the Windows Forms menu items, a context
' menu and the toolbar buttons that the form keeps as event-raising fields. Because each is
' declared WithEvents, any method in the class that names one of them in a Handles clause is wired
' to its events. That wiring moves automatically whenever the field is assigned a new object. The
' options here apply only to this file: Strict Off permits late binding and implicit narrowing
' conversions, while Explicit On still requires every variable to be declared.
Option Strict Off
Option Explicit On
Imports System
Imports System.Security.Cryptography

Imports PV
Imports System.GC
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

Imports ObmeRel

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region "Window Declarations"
    ''' <summary>
    ''' These fields use the classic MenuItem type, so they belong in a MainMenu or ContextMenu tree
    ''' rather than a MenuStrip. Friend access lets any code in the same assembly read or reassign
    ''' them.
    ''' </summary>
    Friend WithEvents FinderTrainingModeMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A MenuItem raises Click when chosen and Popup before its submenu opens. Its Checked and
    ''' Enabled states stay on the object, so a handler can read them back through these fields.
    ''' </summary>
    Friend WithEvents FinderFindModeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderWizardMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderShowTemplate As System.Windows.Forms.MenuItem
    Friend WithEvents AdvancedMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ContextMenu holds its own MenuItems collection and appears only when attached to a
    ''' control's ContextMenu property or shown explicitly with Show.
    ''' </summary>
    Friend WithEvents cmGainOffset As System.Windows.Forms.ContextMenu
    Friend WithEvents CameraGainOffsetMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewCameraGainOffsetMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents cmSnapMaxMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmSnapFullMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmSnapHalfMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileLayoutsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileLoadLayoutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileSaveLayoutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileLayoutDivMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpContentsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents cmHelpOnMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpVisionToolsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpGPLMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpGUIMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents helpCameraDriverMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents ViewLoadDefaultMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem38 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem39 As System.Windows.Forms.MenuItem
    Friend WithEvents WindowWebMainLoginMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents WindowWebOperatorMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents WindowWebPendantMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem37 As System.Windows.Forms.MenuItem
    Friend WithEvents WebI1MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem40 As System.Windows.Forms.MenuItem
    Friend WithEvents WebI2MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents WebI3MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ZoomSelectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem41 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem42 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderEditTemplate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem43 As System.Windows.Forms.MenuItem
    Friend WithEvents ViewLoadRuntimeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents layoutEditMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents LayoutRunMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents LayoutCalMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ToolBarButton raises no Click event of its own. A press surfaces as the owning ToolBar's
    ''' ButtonClick event, whose arguments carry the pressed button, so handlers tell buttons apart
    ''' by comparing that argument with these fields.
    ''' </summary>
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileInitCameraConnect As System.Windows.Forms.MenuItem
    Friend WithEvents CalWizardMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbLock As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileLockMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem45 As System.Windows.Forms.MenuItem
#End Region


End Class
