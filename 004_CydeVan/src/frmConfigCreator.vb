<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConfigCreator
    Inherits System.Windows.Forms.Form

#Region "Class Variables"
    Private FileExist As Boolean
    Private DictioValue As Dictionary(Of String, String)


#End Region

    ''' <summary>
    ''' This tab page has no WithEvents, so no Handles clause can bind to its events. Any handler
    ''' for it has to be attached with AddHandler.
    ''' </summary>
    Private tpSSH As System.Windows.Forms.TabPage

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form still releases its window handle and child controls
        ' even if disposing the component container throws.
        Try
            ' The container stays Nothing when the designer places no container-tracked
            ' components, so it must be checked first. Managed members are released only when
            ' disposing is True, because on the finalizer path they may already have been
            ' finalized.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtSQLBDName As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel1 As BelmeRen.DeltekLabel
    Friend WithEvents txtSQLUserPass As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel2 As BelmeRen.DeltekLabel
    Friend WithEvents txtSQLUser As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel3 As BelmeRen.DeltekLabel
    Friend WithEvents txtSQLIP As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel4 As BelmeRen.DeltekLabel
    Friend WithEvents tpUpdaterGen As System.Windows.Forms.TabPage
    Friend WithEvents txtSSHForwardPort As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel10 As BelmeRen.DeltekLabel
    Friend WithEvents txtSSHForwardIP As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel9 As BelmeRen.DeltekLabel
    Friend WithEvents gbProgLocation As System.Windows.Forms.GroupBox
    Friend WithEvents btZipLocation As BelmeRen.DeltekButton
    Friend WithEvents txtZipLocation As BelmeRen.DeltekTextbox
    Friend WithEvents btFileLocation As BelmeRen.DeltekButton
    Friend WithEvents DeltekLabel17 As BelmeRen.DeltekLabel
    Friend WithEvents txtFichierLocation As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel18 As BelmeRen.DeltekLabel
    Friend WithEvents gbUpdaterGen As System.Windows.Forms.GroupBox
    Friend WithEvents txtUpdateGenBDName As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel11 As BelmeRen.DeltekLabel
    Friend WithEvents txtUpdateGenUserPass As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel12 As BelmeRen.DeltekLabel
    Friend WithEvents txtUpdateGenUserName As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel13 As BelmeRen.DeltekLabel
    Friend WithEvents txtUpdateGenIP As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel14 As BelmeRen.DeltekLabel
    Friend WithEvents txtSSHPort As BelmeRen.DeltekTextbox
    Friend WithEvents lblPort As BelmeRen.DeltekLabel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnEntrepotScan As BelmeRen.DeltekButton
    Friend WithEvents txtEntrepotScan As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel15 As BelmeRen.DeltekLabel
    Friend WithEvents chkRunOnClientMachine As BelmeRen.DeltekCheckBox
    Friend WithEvents lblRunOnClientMachine As BelmeRen.DeltekLabel
    Friend WithEvents btCQMain As BelmeRen.DeltekButton
    Friend WithEvents txtCQMain As BelmeRen.DeltekTextbox
    Friend WithEvents lblCQMain As BelmeRen.DeltekLabel
    Friend WithEvents lblVersion As BelmeRen.DeltekLabel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnTraitementDeTexte As BelmeRen.DeltekButton
    Friend WithEvents txtTraitementDeTexte As BelmeRen.DeltekTextbox
    Friend WithEvents lblTraitementDeTexte As BelmeRen.DeltekLabel
    Friend WithEvents gbApplicationCourriel As System.Windows.Forms.GroupBox
    Friend WithEvents btnCourriel As BelmeRen.DeltekButton
    Friend WithEvents txtCourriel As BelmeRen.DeltekTextbox
    Friend WithEvents DeltekLabel5 As BelmeRen.DeltekLabel

End Class
