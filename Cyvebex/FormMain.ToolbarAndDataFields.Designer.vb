Imports System.Data
Imports System.Data.OleDb
Imports Infragistics.Win.UltraWinToolbars
Imports System.Drawing
Imports Infragistics.Win.UltraWinGrid
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree



Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region " Controls Declarations "

    Friend WithEvents lblNFDailyValue3 As System.Windows.Forms.Label
    Friend WithEvents OleDbUpdateCommand4 As System.Data.OleDb.OleDbCommand
    Friend WithEvents lblNF1PRule21 As System.Windows.Forms.Label
    Friend WithEvents lblNFDailyValue2 As System.Windows.Forms.Label
    Friend WithEvents daFood_Group As System.Data.OleDb.OleDbDataAdapter
    Friend WithEvents OleDbInsertCommand4 As System.Data.OleDb.OleDbCommand
    Friend WithEvents daFood As System.Data.OleDb.OleDbDataAdapter
    Friend WithEvents dvRecipe As System.Data.DataView
    Friend WithEvents daWeight As System.Data.OleDb.OleDbDataAdapter
    Friend WithEvents OleDbSelectCommand4 As System.Data.OleDb.OleDbCommand
    Friend WithEvents btnNFDetails As System.Windows.Forms.Button
    Friend WithEvents daDaily_Values As System.Data.OleDb.OleDbDataAdapter
    Friend WithEvents OleDbSelectCommand10 As System.Data.OleDb.OleDbCommand
    Friend WithEvents dvDaily_Values As System.Data.DataView
    Friend WithEvents dvRecipe_Type_Res As System.Data.DataView
    Friend WithEvents daParam_Search As System.Data.OleDb.OleDbDataAdapter
    Friend WithEvents utmMainMenu As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _FormMain_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents OleDbDeleteCommand6 As System.Data.OleDb.OleDbCommand
    Friend WithEvents _FormMain_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _FormMain_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents dvIngredient As System.Data.DataView
    Friend WithEvents dvRecipe_Type As System.Data.DataView
    Friend WithEvents _FormMain_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents daParam_General As System.Data.OleDb.OleDbDataAdapter
    Friend WithEvents OleDbUpdateCommand7 As System.Data.OleDb.OleDbCommand
    Friend WithEvents daParam_MMUnit As System.Data.OleDb.OleDbDataAdapter
    Friend WithEvents UTEPreparation As System.Windows.Forms.TextBox
    Friend WithEvents UTEIngredients As System.Windows.Forms.TextBox
    Friend WithEvents UMEIngredientsScale As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
    Friend WithEvents OleDbInsertCommand6 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand3 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand4 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand3 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand5 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand6 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand9 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand7 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand8 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand9 As System.Data.OleDb.OleDbCommand
    Friend WithEvents dvRecipe_Group As System.Data.DataView
    Friend WithEvents OleDbCommand10 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand11 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand12 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbDeleteCommand5 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand13 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand14 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand15 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand16 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbUpdateCommand5 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand17 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand18 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbInsertCommand5 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand5 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbInsertCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbUpdateCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand13 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbDeleteCommand3 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand7 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand6 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand11 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand8 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand12 As System.Data.OleDb.OleDbCommand

#End Region

End Class
