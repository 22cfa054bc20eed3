Partial Class FormEdit
    Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
         If Not (components Is Nothing) Then
            components.Dispose()
         End If
      End If
      MyBase.Dispose(disposing)
   End Sub

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   Friend WithEvents TreeRecipeType As Infragistics.Win.UltraWinTree.UltraTree
   Friend WithEvents PanelGeneral As System.Windows.Forms.Panel
   Friend WithEvents lblGeneralRecipeTxt As System.Windows.Forms.Label
   Friend WithEvents UTEGeneralRecipeTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents PanelIngredients As System.Windows.Forms.Panel
   Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
   Friend WithEvents _FormEditUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
   Friend WithEvents _FormEditUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
   Friend WithEvents _FormEditUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
   Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
   Friend WithEvents _FormEditUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
   Friend WithEvents UTEGeneralCommentTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents lblGeneralCommentTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralSourceTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralCookTimeTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralPrepTimeTxt As System.Windows.Forms.Label
   Friend WithEvents UTEGeneralPrepTimeTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents UTEGeneralCookTimeTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents UTEGeneralSourceTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
   Friend WithEvents lblGeneralRecipeTypeTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralRecipeTypVal As System.Windows.Forms.Label
   Friend WithEvents lblGeneralRecipeTypTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralRecipeGrpVal As System.Windows.Forms.Label
   Friend WithEvents lblGeneralRecipeGrpTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralArrow As System.Windows.Forms.Label
   Friend WithEvents utmEditRecipe As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
   Friend WithEvents _FormEditAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
   Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
   Friend WithEvents DockableWindow2 As Infragistics.Win.UltraWinDock.DockableWindow
   Friend WithEvents DockableWindow3 As Infragistics.Win.UltraWinDock.DockableWindow
   Friend WithEvents DockableWindow4 As Infragistics.Win.UltraWinDock.DockableWindow
   Friend WithEvents PaneltlbrEditRecipe As System.Windows.Forms.Panel
   Friend WithEvents UTEPreparationTxt As System.Windows.Forms.TextBox
   Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
   Friend WithEvents _PaneltlbrEditRecipe_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents lblIngredients3 As System.Windows.Forms.Label
   Friend WithEvents _PaneltlbrEditRecipe_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents _PaneltlbrEditRecipe_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents _PaneltlbrEditRecipe_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents PanelPreparation As System.Windows.Forms.Panel
   Friend WithEvents PanelIngredientsScaling As System.Windows.Forms.Panel
   Friend WithEvents _PanelIngredientsDetail_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents _PanelIngredientsDetail_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents lblIngredients1 As System.Windows.Forms.Label
   Friend WithEvents _PanelIngredientsDetail_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents UMEIngredientsServings As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
   Friend WithEvents PanelIngredientsDetail As System.Windows.Forms.Panel
   Friend WithEvents _PanelIngredientsDetail_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents utmEditIngredient As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
   Friend WithEvents lblIngredients2 As System.Windows.Forms.Label
   Friend WithEvents gridIngredient As Infragistics.Win.UltraWinGrid.UltraGrid

End Class
