<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmEncoder
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents cboChannels As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl19 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkPublic As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboEncodeType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboFrequency As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboBitrate As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents txtPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtStreamURL As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtDescription As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl23 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSID As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblMountID As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnPort As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents chkNoMeta As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cboServerType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl21 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents FormAssistant1 As DevExpress.XtraBars.FormAssistant
    Friend WithEvents pageStatistics As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents txtUsername As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl24 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl26 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents rdoStats As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cboStatServerType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl29 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnStatPort As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl30 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtStatSID As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl31 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtStatPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl32 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtStatServer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl33 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlStats As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pageOther As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents chkStartup As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkDelayMetaData As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents spnDelayMetaData As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents chkUseDSP As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkIpCheck As DevExpress.XtraEditors.CheckEdit

    ''' <summary>
    ''' These public fields have no initial value: MyEncoder starts as Nothing, and Saved and
    ''' Changed start as False until other code sets them. Code reading them must allow for that
    ''' unset state.
    ''' </summary>
    Public MyEncoder As Encoder

    Public EditMode As _EditMode

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base XtraForm cleanup run even when disposing one of the contained
        ' components throws, so a failure there cannot leave the form itself half released.
        Try
            ' Contained components are released only on an explicit Dispose call; when disposing
            ' is False the call comes from finalization, where those objects may already be
            ' finalized and must not be touched. The Nothing check covers a form that never
            ' created the container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' Passes the same disposing flag through, so the base class takes the same path
            ' (managed plus unmanaged, or unmanaged only) as the cleanup above.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
