' Declares the controls of a Windows Forms configuration form and releases them when it closes.
' Text boxes and labels cover SQL connection settings (IP, user, password, database name), SSH
' port and forwarding IP and port, and a second set of connection fields grouped under
' gbUpdaterGen. Further text boxes, each with a browse button, hold file and zip locations and
' paths for EntrepotScan, CQMain, word processing and e-mail. Two fields, a Boolean flag and a
' string-to-string dictionary, are also declared here, along with a run-on-client-machine checkbox
' and a version label.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConfigCreator
    Inherits System.Windows.Forms.Form

#Region "Class Variables"
    Private FileExist As Boolean
    Private DictioValue As Dictionary(Of String, String)


#End Region

    ''' <summary>
    ''' Unlike tpUpdaterGen, this tab page is private and not WithEvents, so no Handles clause can
    ''' attach to its events.
    ''' </summary>
    Private tpSSH As System.Windows.Forms.TabPage

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Dispose still runs if disposing the component container
        ' throws, so the form's own resources are released either way.
        Try
            ' Managed components are released only on an explicit Dispose (disposing True), not
            ' during finalization, and only when a container exists, since components may be
            ' Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in the partial class bind to these controls through Handles
    ''' clauses, so renaming a field also means renaming every Handles clause that refers to it.
    ''' </summary>
    Friend WithEvents txtSQLBDName As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel1 As BelmeRen.EvrorenLabel
    Friend WithEvents txtSQLUserPass As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel2 As BelmeRen.EvrorenLabel
    Friend WithEvents txtSQLUser As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel3 As BelmeRen.EvrorenLabel
    Friend WithEvents txtSQLIP As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel4 As BelmeRen.EvrorenLabel
    Friend WithEvents tpUpdaterGen As System.Windows.Forms.TabPage
    Friend WithEvents txtSSHForwardPort As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel10 As BelmeRen.EvrorenLabel
    Friend WithEvents txtSSHForwardIP As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel9 As BelmeRen.EvrorenLabel
    Friend WithEvents gbProgLocation As System.Windows.Forms.GroupBox
    Friend WithEvents btZipLocation As BelmeRen.EvrorenButton
    Friend WithEvents txtZipLocation As BelmeRen.EvrorenTextbox
    Friend WithEvents btFileLocation As BelmeRen.EvrorenButton
    Friend WithEvents DeltekLabel17 As BelmeRen.EvrorenLabel
    Friend WithEvents txtFichierLocation As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel18 As BelmeRen.EvrorenLabel
    Friend WithEvents gbUpdaterGen As System.Windows.Forms.GroupBox
    Friend WithEvents txtUpdateGenBDName As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel11 As BelmeRen.EvrorenLabel
    Friend WithEvents txtUpdateGenUserPass As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel12 As BelmeRen.EvrorenLabel
    Friend WithEvents txtUpdateGenUserName As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel13 As BelmeRen.EvrorenLabel
    Friend WithEvents txtUpdateGenIP As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel14 As BelmeRen.EvrorenLabel
    Friend WithEvents txtSSHPort As BelmeRen.EvrorenTextbox
    Friend WithEvents lblPort As BelmeRen.EvrorenLabel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnEntrepotScan As BelmeRen.EvrorenButton
    Friend WithEvents txtEntrepotScan As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel15 As BelmeRen.EvrorenLabel
    Friend WithEvents chkRunOnClientMachine As BelmeRen.EvrorenCheckBox
    Friend WithEvents lblRunOnClientMachine As BelmeRen.EvrorenLabel
    Friend WithEvents btCQMain As BelmeRen.EvrorenButton
    Friend WithEvents txtCQMain As BelmeRen.EvrorenTextbox
    Friend WithEvents lblCQMain As BelmeRen.EvrorenLabel
    Friend WithEvents lblVersion As BelmeRen.EvrorenLabel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnTraitementDeTexte As BelmeRen.EvrorenButton
    Friend WithEvents txtTraitementDeTexte As BelmeRen.EvrorenTextbox
    Friend WithEvents lblTraitementDeTexte As BelmeRen.EvrorenLabel
    Friend WithEvents gbApplicationCourriel As System.Windows.Forms.GroupBox
    Friend WithEvents btnCourriel As BelmeRen.EvrorenButton
    Friend WithEvents txtCourriel As BelmeRen.EvrorenTextbox
    Friend WithEvents DeltekLabel5 As BelmeRen.EvrorenLabel

End Class
