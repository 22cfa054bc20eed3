Imports ADODB
Imports System.Data.SqlClient
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblNFVitaminEDVal As System.Windows.Forms.Label
    Friend WithEvents lblNFVitaminETxt As System.Windows.Forms.Label
    Friend WithEvents lblNFThiaminTxt As System.Windows.Forms.Label
    Friend WithEvents lblNFThiaminDval As System.Windows.Forms.Label
    Friend WithEvents lblNF1PRule15 As System.Windows.Forms.Label
    Friend WithEvents lblNFBullet4 As System.Windows.Forms.Label
    Friend WithEvents lblNFRiboflavinDVal As System.Windows.Forms.Label
    Friend WithEvents dvWeight As System.Data.DataView
    Friend WithEvents lblNFRiboflavinTxt As System.Windows.Forms.Label
    Friend WithEvents lblNF1PRule16 As System.Windows.Forms.Label
    Friend WithEvents lblNFPotassiumDVal As System.Windows.Forms.Label
    Friend WithEvents dvFood As System.Data.DataView
    Friend WithEvents lblNFPotassiumVal As System.Windows.Forms.Label
    Friend WithEvents lblNFPotassiumTxt As System.Windows.Forms.Label
    Friend WithEvents lblNFNiacinTxt As System.Windows.Forms.Label
    Friend WithEvents lblNFNiacinDVal As System.Windows.Forms.Label
    Friend WithEvents OleDbDeleteCommand8 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblNF1PRule17 As System.Windows.Forms.Label
    Friend WithEvents lblNFBullet5 As System.Windows.Forms.Label
    Friend WithEvents lblNFVitaminB6DVal As System.Windows.Forms.Label
    Friend WithEvents OleDbUpdateCommand8 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblNFVitaminB6Txt As System.Windows.Forms.Label
    Friend WithEvents lblNFFolateTxt As System.Windows.Forms.Label
    Friend WithEvents lblNFFolateDVal As System.Windows.Forms.Label
    Friend WithEvents lblNF1PRule18 As System.Windows.Forms.Label
    Friend WithEvents OleDbInsertCommand8 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblNFBullet6 As System.Windows.Forms.Label
    Friend WithEvents lblNFVitaminB12DVal As System.Windows.Forms.Label
    Friend WithEvents lblNFVitaminB12Txt As System.Windows.Forms.Label
    Friend WithEvents OleDbSelectCommand15 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblNFPantothenicAcidTxt As System.Windows.Forms.Label
    Friend WithEvents lblNFPantothenicAcidDVal As System.Windows.Forms.Label
    Friend WithEvents lblNF1PRule19 As System.Windows.Forms.Label
    Friend WithEvents OleDbDeleteCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblNFBullet7 As System.Windows.Forms.Label
    Friend WithEvents lblNFPhosphorusDVal As System.Windows.Forms.Label
    Friend WithEvents lblNFPhosphorusTxt As System.Windows.Forms.Label
    Friend WithEvents lblNFMagnesiumTxt As System.Windows.Forms.Label
    Friend WithEvents OleDbUpdateCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblNFMagnesiumDVal As System.Windows.Forms.Label
    Friend WithEvents lblNF1PRule20 As System.Windows.Forms.Label
    Friend WithEvents lblNFBullet8 As System.Windows.Forms.Label
    Friend WithEvents OleDbInsertCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblNFZincDVal As System.Windows.Forms.Label
    Friend WithEvents lblNFZincTxt As System.Windows.Forms.Label
    Friend WithEvents OleDbSelectCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblNFCopperTxt As System.Windows.Forms.Label
    Friend WithEvents lblNFCopperDVal As System.Windows.Forms.Label
    Friend WithEvents btnIngredientScaleNow As System.Windows.Forms.Button
    Friend WithEvents lblGeneralRecipeVal As System.Windows.Forms.Label
    Friend WithEvents OleDbDeleteCommand7 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblGeneralCommentVal As System.Windows.Forms.Label
    Friend WithEvents lblGeneralPrepTimeVal As System.Windows.Forms.Label
    Friend WithEvents lblGeneralCookTimeVal As System.Windows.Forms.Label
    Friend WithEvents OleDbUpdateCommand6 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblGeneralSourceVal As System.Windows.Forms.Label
    Friend WithEvents _FormMainUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _FormMainUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents OleDbInsertCommand7 As System.Data.OleDb.OleDbCommand
    Friend WithEvents _FormMainUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _FormMainUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _FormMainAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
    Friend WithEvents WindowDockingArea2 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents OleDbSelectCommand14 As System.Data.OleDb.OleDbCommand
    Friend WithEvents DockableWindow5 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents DockableWindow6 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents DockableWindow7 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents OleDbDeleteCommand4 As System.Data.OleDb.OleDbCommand
End Class
