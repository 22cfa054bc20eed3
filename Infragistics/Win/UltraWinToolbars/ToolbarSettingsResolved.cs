/*
 * Works out the effective value of each toolbar setting and allows none of them to be set. Every
 * property reads the toolbar's own Settings first, then the manager's ToolbarSettings, then a
 * fixed default or one chosen by the manager's Style. Depending on the property, a value counts as
 * unset when it is DefaultableBoolean.Default, -1, an enum value of zero, or a named Default
 * member. A few properties apply design-mode, inherited-toolbar or main-menu-bar rules before that
 * chain runs. Nothing is cached, so each read reflects the settings as they are at that moment.
 */
namespace Infragistics.Win.UltraWinToolbars
{
	/// <summary>
	/// Returned by the ToolBase.SettingsResolved, disallows setting of properties so they cannot be inadvertently modified.
	/// </summary>
	public class ToolbarSettingsResolved
	{
		#region Member Variables

		/// <summary>
		/// The toolbar whose settings are resolved; every getter also reaches the manager through
		/// it, so it must be non-null and have a manager before any property is read.
		/// </summary>
		private UltraToolbar box = null;

		#endregion Member Variables

		#region Constructor

		/// <summary>
		/// Internal, so instances are created only inside the assembly; the field is never
		/// reassigned afterwards, so an instance stays tied to one toolbar for its lifetime.
		/// </summary>
		internal ToolbarSettingsResolved( UltraToolbar toolbar )
		{
			this.box = toolbar;
		}

		#endregion Constructor

		#region Properties

		#region Extended not in Standard

		#region AllowCustomizeResolved

		/// <summary>
		/// Returns a boolean indicating whether the toolbar can be customized.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.AllowCustomize"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.AllowCustomize"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// <p class="body">In addition, the AllowCustomizeResolved property always returns false at designtime if the toolbar is inherited.</p>
		/// </remarks>
		public bool AllowCustomizeResolved
		{
			get
			{
				// In design mode the settings chain is skipped entirely: customizing is allowed
				// for a toolbar the form defines itself and refused for an inherited one, whatever
				// AllowCustomize holds at either level.
				if ( this.box.ToolbarsManager.IsDesignMode )
				{
					if ( this.box.Inherited )
						return false;
					else
						return true;
				}
				// At run time an unset value at both levels gives true, so toolbars can be
				// customized unless some level sets False.
				return this.ResolveBooleanValue( this.box.Settings.AllowCustomize, this.box.ToolbarsManager.ToolbarSettings.AllowCustomize, true );
			}
		}

		#endregion AllowCustomizeResolved

		#region AllowDockTopResolved

		/// <summary>
		/// Returns a boolean indicating whether the toolbar can be docked to an <see cref="UltraToolbarsDockArea"/> at the top of the form.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.AllowDockTop"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.AllowDockTop"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public bool AllowDockTopResolved
		{
			get
			{
				// Same three-step chain as the other dock flags, defaulting to true; for example
				// toolbar Default and manager False yields false.
				return this.ResolveBooleanValue( this.box.Settings.AllowDockTop, this.box.ToolbarsManager.ToolbarSettings.AllowDockTop, true );
			}
		}

		#endregion AllowDockTopResolved

		#region AllowDockBottomResolved

		/// <summary>
		/// Returns a boolean indicating whether the toolbar can be docked to an <see cref="UltraToolbarsDockArea"/> at the bottom of the form.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.AllowDockBottom"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.AllowDockBottom"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public bool AllowDockBottomResolved
		{
			get
			{
				// Defaults to true when neither level sets AllowDockBottom; an explicit toolbar
				// value beats the manager's value in either direction.
				return this.ResolveBooleanValue( this.box.Settings.AllowDockBottom, this.box.ToolbarsManager.ToolbarSettings.AllowDockBottom, true );
			}
		}

		#endregion AllowDockBottomResolved

		#region AllowDockLeftResolved

		/// <summary>
		/// Returns a boolean indicating whether the toolbar can be docked to an <see cref="UltraToolbarsDockArea"/> at the left of the form.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.AllowDockLeft"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.AllowDockLeft"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public bool AllowDockLeftResolved
		{
			get
			{
				// Resolved independently of the other sides, so disallowing left docking leaves
				// top, bottom and right unaffected.
				return this.ResolveBooleanValue( this.box.Settings.AllowDockLeft, this.box.ToolbarsManager.ToolbarSettings.AllowDockLeft, true );
			}
		}

		#endregion AllowDockLeftResolved

		#region AllowDockRightResolved

		/// <summary>
		/// Returns a boolean indicating whether the toolbar can be docked to an <see cref="UltraToolbarsDockArea"/> at the right of the form.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.AllowDockRight"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.AllowDockRight"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public bool AllowDockRightResolved
		{
			get
			{
				// Defaults to true, like the other three docking sides.
				return this.ResolveBooleanValue( this.box.Settings.AllowDockRight, this.box.ToolbarsManager.ToolbarSettings.AllowDockRight, true );
			}
		}

		#endregion AllowDockRightResolved

		#region AllowFloatingResolved

		/// <summary>
		/// Returns a boolean indicating whether the toolbar can float, i.e. be in a floating window or docked as a toolbar to a docked toolbar area.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.AllowFloating"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.AllowFloating"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// <p class="body">In addition, the AllowFloatingResolved property always returns false at designtime if the toolbar is inherited.</p>
		/// </remarks>
		public bool AllowFloatingResolved
		{
			get
			{
				// Unlike AllowCustomizeResolved, design mode alone does not change the result
				// here; only an inherited toolbar in design mode is forced to false, and every
				// other case goes through the normal chain.
				if ( this.box.ToolbarsManager.IsDesignMode && this.box.Inherited )
				{
					return false;
				}
				return this.ResolveBooleanValue( this.box.Settings.AllowFloating, this.box.ToolbarsManager.ToolbarSettings.AllowFloating, true );
			}
		}

		#endregion AllowFloatingResolved

		#region AllowHidingResolved

		/// <summary>
		/// Returns a boolean indicating whether the toolbar can be hidden via the context menu available on the <see cref="UltraToolbarsManager"/>.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.AllowHiding"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.AllowHiding"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// <p class="body">In addition, the AllowHidingResolved property always returns true at designtime.</p>
		/// </remarks>
		public bool AllowHidingResolved
		{
			get
			{
				// Hiding is always allowed in design mode, even when both levels set AllowHiding
				// to False; the chain applies only at run time.
				if ( this.box.ToolbarsManager.IsDesignMode )
				{
					return true;
				}
				return this.ResolveBooleanValue( this.box.Settings.AllowHiding, this.box.ToolbarsManager.ToolbarSettings.AllowHiding, true );
			}
		}

		#endregion AllowHidingResolved

		#region BorderStyleDockedResolved

		/// <summary>
		/// Returns or sets the border style of the toolbar when it is docked. If this toolbar property is not set then the value set on the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/> object is used, otherwise the default value for the toolbar style is returned.
		/// </summary>
		public UIElementBorderStyle BorderStyleDockedResolved
		{
			get
			{
				// An underlying enum value of zero at either level counts as not set, so the next
				// level is tried.
				if ( (int)this.box.Settings.BorderStyleDocked != 0 ) return this.box.Settings.BorderStyleDocked;

				if ( (int)this.box.ToolbarsManager.ToolbarSettings.BorderStyleDocked != 0 ) return this.box.ToolbarsManager.ToolbarSettings.BorderStyleDocked;

				// we need to return the default value, which will vary by style
				//
				if ( this.box.ToolbarsManager.Style == ToolbarStyle.WindowsXP )
					return UIElementBorderStyle.None;

				// Reached only when neither level sets a border style; a manager whose Style is
				// anything other than WindowsXP gets RaisedSoft here, while WindowsXP got None
				// from the check above.
				return UIElementBorderStyle.RaisedSoft;
			}
		}

		#endregion BorderStyleDockedResolved

		#region FillEntireRowResolved

		/// <summary>
		/// Indicates whether toolbar should fill the rest of the space in the row when there are no more tools to be shown.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.FillEntireRow"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.FillEntireRow"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// <p class="body">In addition, the FillEntireRowResolved property always returns true if <see cref="UltraToolbar.IsMainMenuBar"/> is true.</p>
		/// </remarks>
		public bool FillEntireRowResolved
		{
			get
			{
				// The main menu bar always fills its row, even when FillEntireRow is set to False
				// on the toolbar or on the manager.
				if ( this.box.IsMainMenuBar ) 
					return true;

				// The only boolean in this class whose fallback is false, so ordinary toolbars
				// size to their tools unless some level sets True.
				return this.ResolveBooleanValue( this.box.Settings.FillEntireRow, this.box.ToolbarsManager.ToolbarSettings.FillEntireRow, false );
			}
		}

		#endregion FillEntireRowResolved

		#region GrabHandleStyleResolved

		/// <summary>
		/// Returns or sets the appearance of this toolbar's grab handle when it is docked.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.GrabHandleStyle"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.GrabHandleStyle"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public GrabHandleStyle GrabHandleStyleResolved
		{
			get
			{
				// As with the docked border style, an enum value of zero at either level means not
				// set.
				if ( (int)this.box.Settings.GrabHandleStyle != 0 ) 
					return this.box.Settings.GrabHandleStyle;

				if ( (int)this.box.ToolbarsManager.ToolbarSettings.GrabHandleStyle != 0 )
					return this.box.ToolbarsManager.ToolbarSettings.GrabHandleStyle;

				if ( this.box.ToolbarsManager.Style == ToolbarStyle.WindowsXP )
					return GrabHandleStyle.OfficeXP;

				// The fallback depends on the manager's Style: WindowsXP gets OfficeXP and every
				// other style gets Office2000.
				return GrabHandleStyle.Office2000;
			}
		}
		#endregion GrabHandleStyleResolved

		#region PaddingBottomResolved

		/// <summary>
		/// Retrieves the padding for toolbar items from the bottom of their toolbar area resolving it for values from the <see cref="ToolbarSettings"/> objects.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.PaddingBottom"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.PaddingBottom"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public int PaddingBottomResolved
		{
			get 
			{
				// -1 marks an unset padding, so 0 is a real value that stops the chain; for
				// example toolbar -1 and manager 3 resolves to 3.
				if ( this.box.Settings.PaddingBottom != -1 )
					return this.box.Settings.PaddingBottom;

				if ( this.box.ToolbarsManager.ToolbarSettings.PaddingBottom != -1 )
					return this.box.ToolbarsManager.ToolbarSettings.PaddingBottom;

				// All four sides share the manager's DefaultToolBarPadding as their final
				// fallback.
				return this.box.ToolbarsManager.DefaultToolBarPadding;
			}
		}

		#endregion PaddingBottomResolved
		
		#region PaddingTopResolved

		/// <summary>
		/// Returns the padding for toolbar items from the top of their toolbar area resolving it for values from the <see cref="ToolbarSettings"/> objects.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.PaddingTop"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.PaddingTop"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public int PaddingTopResolved
		{
			get
			{
				// Same -1 convention as the other sides; each side is resolved on its own, so a
				// toolbar may override only its top padding.
				if ( this.box.Settings.PaddingTop != -1 )
					return this.box.Settings.PaddingTop;

				if ( this.box.ToolbarsManager.ToolbarSettings.PaddingTop != -1 )
					return this.box.ToolbarsManager.ToolbarSettings.PaddingTop;

				return this.box.ToolbarsManager.DefaultToolBarPadding;
			}
		}
		#endregion PaddingTopResolved

		#region PaddingLeftResolved

		/// <summary>
		/// Returns the padding for toolbar items from the left of their toolbar area resolving it for values from the <see cref="ToolbarSettings"/> objects.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.PaddingLeft"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.PaddingLeft"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public int PaddingLeftResolved
		{
			get
			{
				// Left padding follows the same -1 chain; toolbar 0 and manager 5 gives 0, since
				// only -1 is skipped.
				if ( this.box.Settings.PaddingLeft != -1 )
					return this.box.Settings.PaddingLeft;

				if ( this.box.ToolbarsManager.ToolbarSettings.PaddingLeft != -1 )
					return this.box.ToolbarsManager.ToolbarSettings.PaddingLeft;

				return this.box.ToolbarsManager.DefaultToolBarPadding;
			}
		}
		#endregion PaddingLeftResolved

		#region PaddingRightResolved

		/// <summary>
		/// Returns the padding for toolbar items from the right of their toolbar area resolving it for values from the <see cref="ToolbarSettings"/> objects.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.PaddingRight"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.PaddingRight"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public int PaddingRightResolved
		{
			get
			{
				// Resolved like the other sides, with -1 meaning not set.
				if ( this.box.Settings.PaddingRight != -1 )
					return this.box.Settings.PaddingRight;

				if ( this.box.ToolbarsManager.ToolbarSettings.PaddingRight != -1 )
					return this.box.ToolbarsManager.ToolbarSettings.PaddingRight;

				return this.box.ToolbarsManager.DefaultToolBarPadding;
			}
		}

		#endregion PaddingRightResolved

		#region CaptionPlacementResolved

		/// <summary>
		/// Returns the location of the button caption in relation to its image.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.CaptionPlacement"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.CaptionPlacement"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public TextPlacement CaptionPlacementResolved
		{
			get
			{
				// TextPlacement.Default means not set at either level; when neither level sets a
				// placement, the caption goes Above the image.
				if ( this.box.Settings.CaptionPlacement != TextPlacement.Default ) 
					return this.box.Settings.CaptionPlacement;

				if ( this.box.ToolbarsManager.ToolbarSettings.CaptionPlacement != TextPlacement.Default )
					return this.box.ToolbarsManager.ToolbarSettings.CaptionPlacement;

				return TextPlacement.Above;
			}
		}

		#endregion CaptionPlacementResolved

		#region ToolDisplayStyleResolved

		/// <summary>
		/// Returns whether to display images and text, image only, or text only on a toolbar.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.ToolDisplayStyle"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.ToolDisplayStyle"/> property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>
		public ToolDisplayStyle ToolDisplayStyleResolved
		{
			get
			{
				// DefaultForToolType means not set and is also the final fallback, so the resolved
				// value can still be DefaultForToolType, which leaves the choice to each tool
				// type.
				if ( this.box.Settings.ToolDisplayStyle != ToolDisplayStyle.DefaultForToolType )
					return this.box.Settings.ToolDisplayStyle;

				if ( this.box.ToolbarsManager.ToolbarSettings.ToolDisplayStyle != ToolDisplayStyle.DefaultForToolType )
					return this.box.ToolbarsManager.ToolbarSettings.ToolDisplayStyle;

				return ToolDisplayStyle.DefaultForToolType;
			}
		}
		#endregion ToolDisplayStyleResolved

		#region ToolSpacingResolved

		/// <summary>
		/// Returns the space (in pixels) between tools appearing in the toolbar.
		/// </summary>
		/// <remarks>
		/// <p class="body">Value from the <see cref="ToolbarSettings"/>.<see cref="ToolbarSettings.ToolSpacing"/> property if not set
		/// then the value from the <see cref="UltraToolbarsManager"/>.<see cref="UltraToolbarsManager.ToolbarSettings"/>.<see cref="ToolbarSettings.ToolSpacing"/>
		/// property is used, if that is not set then the default value is returned.
		/// </p>
		/// </remarks>		
		public int ToolSpacingResolved
		{
			get
			{
				// -1 means not set, so a spacing of 0 set on the toolbar is kept and places tools
				// with no gap between them.
				if ( this.box.Settings.ToolSpacing != -1 )
					return this.box.Settings.ToolSpacing;

				if ( this.box.ToolbarsManager.ToolbarSettings.ToolSpacing != -1 )
					return this.box.ToolbarsManager.ToolbarSettings.ToolSpacing;

				// Used when neither level sets a spacing; the value comes from a constant on
				// UltraToolbar.
				return UltraToolbar.DEFAULT_TOOL_SPACING;
			}
		}

		#endregion ToolSpacingResolved

		#endregion Extended not in Standard

		#endregion Properties

		#region Methods

		#region ResolveBooleanValue

		/// <summary>
		/// Shared by the boolean properties: an explicit True or False on the toolbar wins, Default
		/// defers to the manager, and Default at both levels yields defaultValue. For example
		/// toolbar Default, manager True and default false returns true.
		/// </summary>
		private bool ResolveBooleanValue(DefaultableBoolean settingsValue, DefaultableBoolean toolbarsManagerValue, bool defaultValue)
		{
			switch ( settingsValue )
			{
				case DefaultableBoolean.True:
					return true;
				case DefaultableBoolean.False:
					return false;
				case DefaultableBoolean.Default:
				{
					switch ( toolbarsManagerValue )
					{
						case DefaultableBoolean.True:
							return true;
						case DefaultableBoolean.False:
							return false;
						case DefaultableBoolean.Default:
							return defaultValue;
					}
					// Reached only when the manager's value is none of the three named members;
					// control then falls to the final false.
					break;
				}
			}

			// Also reached for a toolbar value outside the three named members, so any such value
			// resolves to false rather than to defaultValue.
			return false;
		}

		#endregion ResolveBooleanValue

		#endregion Methods
	}
}
