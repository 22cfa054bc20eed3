/*
 * Shows a control as a pop-up beside a screen area and keeps a static chain of open pop-ups:
 * s_Instance is the newest, and each manager links back through m_MasterDropDownManager to the one
 * that was current when it opened. DropDown builds a manager, and Setup reparents the edit control
 * onto a borderless DropDownForm or the top-level control, sizes it with UpdateSize and registers
 * the message filter. PreFilterMessage, form deactivation, owner deactivation and form disposal
 * all lead to CloseDropDown, which runs Closing along the chain to restore the control's parent
 * and raise CloseUp. The static query and set methods find the manager for an owner by walking
 * that chain. A separate activation hook reports window activation changes to ActivationChanged
 * subscribers while any are attached.
 */
#region Using directives

using Infragistics.Shared;
using System;
using System.Security.Permissions;
using System.Security;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;

#endregion // Using directives

namespace Infragistics.Win
{
	/// <summary>
	/// Object that manages the visibility of a control as well as positioning and sizing.
	/// </summary>
	[System.Security.SuppressUnmanagedCodeSecurityAttribute()]
	[System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public sealed partial class DropDownManager : System.Windows.Forms.IMessageFilter
	{
		/// <summary>
		/// Head of the chain: the newest open manager, or null when nothing is dropped down.
		/// Walking m_MasterDropDownManager from here goes from the newest manager to the oldest.
		/// </summary>
		private static DropDownManager					s_Instance			= null;

		/// <summary>
		/// Borderless form that hosts the edit control. When it is null, the edit control is
		/// parented to the top-level control and positioned in that control's client coordinates.
		/// Closing disposes it and sets it back to null, and FormDeactivate tests it to skip work
		/// after the dropdown has closed.
		/// </summary>
		private Form						m_FormToBeDisplayed		= null;

		private Control						m_Owner;				// owner control
		private Control						m_EditControl;          // control that gets dropped down
		private Control						m_DropDownControl;      // control whose messages never close the dropdown
		/// <summary>
		/// Captured in Setup before reparenting and restored in Closing. If reading the parent
		/// fails under the assert, it stays null and Closing sets the control's parent to null.
		/// </summary>
		private Control						m_OldParent;			// parent control before this control was made a parent

		/// <summary>
		/// Handler that Closing removes from CloseUp after raising the event, so a closed manager
		/// keeps no close-up subscriber.
		/// </summary>
		private EventHandler				m_dToClose				= null;

		/// <summary>
		/// Set at the end of a Setup that runs to completion and cleared at the start of Closing.
		/// Closing therefore does its cleanup only once, even though several close paths can reach
		/// it.
		/// </summary>
		bool								m_isDroppedDown			= false;	// DropDown status flag

		/// <summary>
		/// True while this manager is registered through Application.AddMessageFilter; it keeps the
		/// filter from being added or removed twice.
		/// </summary>
		bool								m_messageHooked			= false;	// status flag for message hook

		/// <summary>
		/// When true, a client-area left or right button-down that triggers auto close-up is
		/// swallowed: PreFilterMessage returns true, so the clicked window never receives it.
		/// </summary>
		private bool		m_EatMouseMessageOnAutoCloseup;

		// the dropdown manager that was current when this one was shown
		private readonly DropDownManager m_MasterDropDownManager;

		/// <summary>
		/// Form or outermost parent of the owner of the oldest manager in the chain, so nested
		/// dropdowns all attach to the same top-level window.
		/// </summary>
		private Control						m_TopLevelControl;      // The top level control of the owner.

		/// <summary>
		/// Where the edit control is placed: the dropdown form when one exists, otherwise the
		/// top-level control. In the second case UpdateSize works in this control's client
		/// coordinates.
		/// </summary>
		private Control	m_ParentControl;				// parent control

		/// <summary>
		/// Final placement computed by UpdateSize. It is in screen coordinates when a form is used
		/// and in m_ParentControl client coordinates otherwise; the ActualPopupRect property
		/// converts it back to screen coordinates.
		/// </summary>
		private Rectangle		m_ActualPopupRect;						//ReadOnly - calculated in setup
		/// <summary>
		/// Screen area the popup should not cover. When it is empty, UpdateSize has no anchor and
		/// only shifts the popup vertically onto the screen.
		/// </summary>
		private Rectangle  m_ExclusionScreenRect;					// ReadWrite
		private bool		m_AlignRight;					//Readonly  
		/// <summary>
		/// Requested, unclipped rectangle. UpdateSize always starts from it, so repeated calls
		/// never compound earlier clipping.
		/// </summary>
		private Rectangle	m_OriginalRequestedScreenRect;					//Readonly  
		/// <summary>
		/// Chooses the side of the exclusion area and therefore which clipping rules UpdateSize
		/// applies.
		/// </summary>
		private DropDownPosition		m_DropDownPosition;					//Readonly  

		/// <summary>
		/// If set, button-down clicks inside the exclusion area do not close this dropdown. The
		/// chain-closing loop in PreFilterMessage also stops at a manager whose exclusion area
		/// holds the mouse.
		/// </summary>
		private bool		m_IgnoreClicksInExclusionRect;					//Indicates whether messages in exclusion area will close the dropdown

		/// <summary>
		/// Raised only from Closing. Its handler is detached right afterwards.
		/// </summary>
		private event EventHandler CloseUp;

		/// <summary>
		/// Set by ScheduleMessageFilterRemoval so the filter ignores every message until
		/// RemoveMessageFilter runs later on the helper form.
		/// </summary>
		private bool m_isMessagesDisabled;

		/// <summary>
		/// This is the class that is used to create a topmost form with no border that our drop-down controls get parented to so that they can appear on top of anything.
		/// </summary>
		public class DropDownForm : Form
		{
			/// <summary>
			/// Manager that created this form; FormDeactivate reads its form and owner fields.
			/// </summary>
			private DropDownManager m_dropDownManager = null;
			/// <summary>
			/// Active window owned directly or indirectly by this form. While it is set, this form
			/// listens to that window's Deactivate and Disposed events instead of closing right
			/// away.
			/// </summary>
			private Form m_owner = null;

			/// <summary>
			/// Class constructor.
			/// </summary>
			/// <param name="dropDownManager"></param>
			public DropDownForm( DropDownManager dropDownManager )
			{
				this.m_dropDownManager = dropDownManager;
			}

			/// <summary>
			/// Called when the form gets disposed.
			/// </summary>
			/// <param name="disposing">True to dispose managed resources</param>
			protected override void Dispose( bool disposing )
			{
				// Unhooks the handlers on any tracked owned window so that window keeps no
				// reference back to this disposed form.
				RemoveOwner();

				base.Dispose( disposing );
			}
		
			/// <summary>
			/// Called when the form gets deactivated.
			/// </summary>
			/// <param name="e">EventArgs instance</param>
			protected override void OnDeactivate(EventArgs e)
			{
				base.OnDeactivate (e);
				
				// If there is an existing dropdown manager object and the the form isn't topmost...
				//
				if (this.m_dropDownManager != null && !this.TopMost )
				{
					// Invoke our helper method async so that it doesn't evaluate the ActiveForm before 
					// the ol one is Deactivated.
					//
					this.BeginInvoke( new MethodInvoker( this.FormDeactivate ) );
				}
			}
		
			/// <summary>
			/// Override of wndproc to prevent the form from being activated by mouse clicks
			/// </summary>
			protected override void WndProc(ref Message message)
			{
				const int WM_MOUSEACTIVATE = 0x0021;
				const int MA_NOACTIVATE = 0x0003;

				// Answering WM_MOUSEACTIVATE with MA_NOACTIVATE lets clicks reach the dropdown's
				// controls without activating the form, so the owner window keeps activation.
				switch (message.Msg)
				{
					case WM_MOUSEACTIVATE:
						message.Result = (IntPtr)MA_NOACTIVATE;
						break;

					default:
						base.WndProc (ref message);
						break;
				}
			}

			private void FormDeactivate( )
			{
				// The manager has already closed and released its form, so there is nothing to do.
				if (this.m_dropDownManager.m_FormToBeDisplayed == null)
					return;

				// Walks ActiveForm and then its Owner chain. If this form appears, the newly
				// active window is owned by the dropdown, for example a dialog opened from it, so
				// the dropdown stays open and watches that window instead. An exception during the
				// walk falls through to closing.
				try
				{
					// If the new active form is owned by this drop down, 
					// keep the drop down open until that form is deactivated.
					//
					for ( Form form = Form.ActiveForm; form != null; form = form.Owner )
					{
						if ( form == this )
						{
							// Tracks the active form itself rather than the intermediate owner,
							// because that form's deactivation is the next point at which to
							// re-check.
							this.m_owner = Form.ActiveForm;
							this.m_owner.Deactivate += new EventHandler(Owner_Deactivate);
							this.m_owner.Disposed += new EventHandler(Owner_Disposed);
							return;
						}
					}
				}
				catch { }
				finally
				{
					Debug.IndentLevel--;
				}

				// Close the dropdown if we get here.
				//
				DropDownManager.CloseDropDown( this.m_dropDownManager.m_Owner );
			}

			/// <summary>
			/// When the tracked owned window loses activation, unhooks it and runs FormDeactivate
			/// again asynchronously, so the check sees the next active form. That run may close the
			/// dropdown or start tracking a newly active owned window.
			/// </summary>
			private void Owner_Deactivate(object sender, EventArgs e)
			{
				// If there is no owner, return since we have already removed the handler.
				//
				if (this.m_owner == null)
					return;

				// Remove the handlers hooked on the owner.
				//
				this.RemoveOwner();

				// If the form isn't topmost, try closing it.
				//
				if (this.m_dropDownManager != null && !this.TopMost)
					this.BeginInvoke(new MethodInvoker(this.FormDeactivate));
			}

			/// <summary>
			/// Disposal of the tracked window only stops tracking; it does not close the dropdown.
			/// </summary>
			private void Owner_Disposed(object sender, EventArgs e)
			{
				// If there is no owner, return since we have already removed the handler.
				//
				if (this.m_owner == null)
					return;

				// Remove the handlers hooked on the owner.
				//
				this.RemoveOwner();
			}

			/// <summary>
			/// Removes the handlers on the owner.
			/// </summary>
			private void RemoveOwner( )
			{
				// If there is no owner, return.
				//
				if (this.m_owner == null)
					return;

				// Remove the handlers hooked up to the previous owner.
				//
				this.m_owner.Deactivate -= new EventHandler(Owner_Deactivate);
				this.m_owner.Disposed -= new EventHandler(Owner_Disposed);
				this.m_owner = null;
			}
		}

		/// <summary>
		/// Event chain of delegates
		/// </summary>		
		static public event ActivationChangedEventHandler ActivationChanged
		{
			// 04/04/2002 surrounding with lock in case 
			// someone adds/removes at the same time
			add
			{
				// Ensure unmanaged code permission before we start the activation hook
				//
				SecurityPermission perm = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );
				// Throws SecurityException if a caller lacks unmanaged code permission, before any
				// subscriber is stored or the hook is created.
				perm.Demand();

				// The add and remove accessors share this lock, so the hook's start and stop calls
				// follow the subscriber list consistently.
				lock (typeof(DropDownManager))			// inter-class safe lock
				{
					if (s_ActivationChanged == null)
						s_ActivationChanged = value;
					else
						s_ActivationChanged += value;

					// The hook object is created on the first subscription and reused afterwards.
					// Start is called on every add, not only the first one.
					if (s_CBTHooker == null)
						s_CBTHooker = new ActivationHook();

					s_CBTHooker.Start();
				}
			}
			remove
			{
				lock (typeof(DropDownManager))			// inter-class safe lock
				{
					if (s_ActivationChanged != null)
						s_ActivationChanged -= value;

					// Stops the hook once the last subscriber is gone. The hook object is kept for
					// a later Start.
					if (s_ActivationChanged == null && s_CBTHooker != null)
						s_CBTHooker.Stop();
				}
			}
		}
		
		// 04/04/2002
		// Added test for null since users may call
		// this method without a dropdown visible.
		static public bool IsDroppedDown(Control owner) 
		{
			// No manager is open, so no owner can be dropped down.
			if (null == s_Instance) 
			{
				return false;
			}

			// ...when owner is null & there is only one dropdown...
			if (null == owner || owner == s_Instance.m_Owner)
				return s_Instance.m_isDroppedDown;
			
			// ...or you're looking at the whole chain
			DropDownManager dropDownManager = s_Instance;
			// Owner is neither null nor the head's owner, so older managers are searched. Example:
			// with chain A then B, B being newest, asking for A's owner steps from B to A and
			// returns A's flag. An owner that is not found returns false.
			while ( dropDownManager.m_MasterDropDownManager != null )
			{
				dropDownManager = dropDownManager.m_MasterDropDownManager;
				if (owner == dropDownManager.m_Owner)
					return dropDownManager.m_isDroppedDown;
			}

			return false;
		}

		/// <summary>
		/// Returns the screen rectangle where the dropdown is located.
		/// </summary>
		static public Rectangle GetDropDownScreenRect(Control owner)
		{
			// Uses the same lookup as IsDroppedDown. It returns the popup rectangle in screen
			// coordinates, or Rectangle.Empty when no manager matches.
			if ( null != s_Instance )
			{
				// ...when owner is null & there is only one dropdown...
				if (null == owner || owner == s_Instance.m_Owner)
					return s_Instance.ActualPopupRect;
			
				// ...or you're looking at the whole chain
				DropDownManager dropDownManager = s_Instance;
				while ( dropDownManager.m_MasterDropDownManager != null )
				{
					dropDownManager = dropDownManager.m_MasterDropDownManager;
					if (owner == dropDownManager.m_Owner)
						return dropDownManager.ActualPopupRect;
				}
			}

			return Rectangle.Empty;
		}

		/// <summary>
		/// Returns the screen rectangle that the dropdown manager believes it will go below.
		/// </summary>
		static public Rectangle GetExclusionScreenRect(Control owner)
		{
			// Uses the same lookup and returns the stored exclusion rectangle unchanged.
			if ( null != s_Instance )
			{
				// ...when owner is null & there is only one dropdown...
				if (null == owner || owner == s_Instance.m_Owner)
					return s_Instance.ExclusionScreenRect;
			
				// ...or you're looking at the whole chain
				DropDownManager dropDownManager = s_Instance;
				while ( dropDownManager.m_MasterDropDownManager != null )
				{
					dropDownManager = dropDownManager.m_MasterDropDownManager;
					if (owner == dropDownManager.m_Owner)
						return dropDownManager.ExclusionScreenRect;
				}
			}

			return Rectangle.Empty;
		}

		/// <summary>
		/// Resets the exclusion area of the drop down
		/// </summary>
		/// <param name="owner"></param>
		/// <param name="newExclusionRect"></param>
		static public void SetExclusionScreenRect(Control owner, Rectangle newExclusionRect)
		{
			// Only stores the rectangle and does not move the popup; ResetDropDownPositionAndSize
			// is the call that re-runs UpdateSize. The walk continues even after the head matched,
			// so every manager in the chain with this owner gets the new rectangle.
			if ( null != s_Instance )
			{
				// ...when owner is null & there is only one dropdown...
				if (null == owner || owner == s_Instance.m_Owner)
					s_Instance.ExclusionScreenRect = newExclusionRect;
			
				// ...or you're looking at the whole chain
				DropDownManager dropDownManager = s_Instance;
				while ( dropDownManager.m_MasterDropDownManager != null )
				{
					dropDownManager = dropDownManager.m_MasterDropDownManager;
					if (owner == dropDownManager.m_Owner)
						dropDownManager.ExclusionScreenRect = newExclusionRect;
				}
			}
		}

		/// <summary>
		/// Gets the original requested screen rectangle for the dropdown
		/// </summary>
		public static Rectangle GetOriginalRequestedScreenRect( Control owner )
		{
			// Uses the same lookup and returns the unclipped rectangle the caller asked for.
			if (null != s_Instance)
			{
				// ...when owner is null & there is only one dropdown...
				if (null == owner || owner == s_Instance.m_Owner)
					return s_Instance.OriginalRequestedScreenRect;
			
				// ...or you're looking at the whole chain
				DropDownManager dropDownManager = s_Instance;
				while (dropDownManager.m_MasterDropDownManager != null)
				{
					dropDownManager = dropDownManager.m_MasterDropDownManager;
					if (owner == dropDownManager.m_Owner)
						return dropDownManager.OriginalRequestedScreenRect;
				}
			}

			return Rectangle.Empty;
		}

		/// <summary>
		/// Resets the requested drop down popup rect 
		/// (i.e. repositions of the dropdown popup to this rect 
		/// which will be changed to "fit" the screen rect of the 
		/// exclusion area if it cannot all fit within the 
		/// visible screen area.
		/// </summary>
		/// <param name="owner"></param>
		/// <param name="newDropDownRect"></param>
		/// <param name="newExclusionRect"></param>
		static public Rectangle ResetDropDownPositionAndSize( Control owner, Rectangle newDropDownRect, Rectangle newExclusionRect )
		{
			// With no dropdown open there is nothing to reposition.
			if (s_Instance == null)
				return Rectangle.Empty;

			// Unlike the getters, the walk below stops at the first older manager whose owner
			// matches.
			DropDownManager ddManager = null;

			// ...when owner is null & there is only one dropdown...
			if (null == owner || owner == s_Instance.m_Owner)
			{
				ddManager = s_Instance;
			}
			else
			{
				// ...or you're looking at the whole chain
				DropDownManager dropDownManager = s_Instance;
				while (dropDownManager.m_MasterDropDownManager != null)
				{
					dropDownManager = dropDownManager.m_MasterDropDownManager;
					if (owner == dropDownManager.m_Owner)
					{
						ddManager = dropDownManager;	
						break;
					}
				}
			}

			if (ddManager == null)
				return Rectangle.Empty;

			bool changed = false;
			bool changedExclusionArea = false;

			// An empty rectangle means keep the current value. A caller can change only the popup
			// rectangle, or only the exclusion area, by passing Rectangle.Empty for the other.
			if (!newDropDownRect.IsEmpty && !newDropDownRect.Equals(ddManager.m_OriginalRequestedScreenRect))
			{
				ddManager.m_OriginalRequestedScreenRect = newDropDownRect;
				changed = true;
			}

			if (!newExclusionRect.IsEmpty && !newExclusionRect.Equals( ddManager.m_ExclusionScreenRect ) )
			{
				ddManager.m_ExclusionScreenRect = newExclusionRect;
				changedExclusionArea = true;
			}

			// UpdateSize runs only when something changed. The returned rectangle is the clipped
			// placement in screen coordinates in either case.
			if (changed || changedExclusionArea )
				ddManager.UpdateSize();

			return ddManager.ActualPopupRect;
		}

		/// <summary>
		/// Closes the dropdown.
		/// </summary>
		static public void CloseDropDown(Control owner)
		{
			// A null owner closes the whole chain. Otherwise the chain is closed only if the owner
			// is found in it, from the newest manager down to and including that owner's manager.
			// An unknown owner does nothing.
			if (null != s_Instance)
			{
				if (owner == null)
					ClosedropDownHelper(null);
				else
				{
					// ...or you're looking at the whole chain
					for (DropDownManager dropDownManager = s_Instance; dropDownManager != null; dropDownManager = dropDownManager.m_MasterDropDownManager)
					{
						if (owner == dropDownManager.m_Owner)
						{
							DropDownManager.ClosedropDownHelper(owner);
							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Closes managers from the newest toward the oldest and stops after the one whose owner
		/// matches. Example: with chain A, B, C and C newest, B's owner closes C and then B, and
		/// s_Instance becomes A. If nothing matches, the loop closes every manager and ends with a
		/// null variable, so s_Instance becomes null.
		/// </summary>
		static private void ClosedropDownHelper( Control owner )
		{
			if ( null == s_Instance )
			{
				return;
			}

			DropDownManager dropDownManager;

			// close the dropdowns up to the one of the owner (if any)
			//
			for ( dropDownManager = s_Instance; dropDownManager != null; dropDownManager = dropDownManager.m_MasterDropDownManager )
			{
				// take cleanup action
				dropDownManager.Closing();

				// if that was the last hwnd in the chain, we're done
				if ( owner == dropDownManager.m_Owner )
				{
					break;
				}
			}

			// remove the owned hwnd(s) and manager(s) from the chain
			if ( null != dropDownManager )
			{
				// Closing also moves s_Instance to its master. Assigning it here makes the final
				// head depend only on where the loop stopped.
				s_Instance = dropDownManager.m_MasterDropDownManager;
			}
			else
			{
				s_Instance = null;
			}
		}

		/// <summary>
		/// Shows a dropdown.
		/// </summary>
		static public void DropDown(
			Control owner,
			Control dropdownControl,
			Control editControl,
			EventHandler closeUpHandler,
			Rectangle exclusionArea,
			Size dropDownSize,
			Point location,
			bool alignRight )
		{
			// Defaults: clear any existing chain, close when the user clicks outside, let clicks
			// in the exclusion area close the dropdown, and place the popup below the exclusion
			// area.
			DropDown( owner,
				dropdownControl,
				editControl,
				closeUpHandler,
				exclusionArea,
				dropDownSize,
				location,
				alignRight,
				true,                /* clear existing dropdowns */
				true,                /* auto closeup */
				false,               /* ignore clicks in exclusion area */
				DropDownPosition.BelowExclusionRect );
		}

		/// <summary>
		/// Shows a dropdown.
		/// </summary>
		/// <param name="owner"></param>
		/// <param name="dropdownControl"></param>
		/// <param name="editControl"></param>
		/// <param name="closeUpHandler"></param>
		/// <param name="exclusionArea"></param>
		/// <param name="dropDownSize"></param>
		/// <param name="location"></param>
		/// <param name="alignRight"></param>
		/// <param name="clearExisting"></param>
		/// <param name="autoCloseUp"></param>
		/// <param name="ignoreClicksInExclusionArea"></param>
		/// <param name="dropDownPosition"></param>
		static public void DropDown( 
			Control owner, 
			Control dropdownControl,
			Control editControl,
			EventHandler closeUpHandler,
			Rectangle exclusionArea,
			Size dropDownSize,
			Point location,
			bool alignRight,
			bool clearExisting,
			bool autoCloseUp,
			bool ignoreClicksInExclusionArea,
			DropDownPosition dropDownPosition )
		{
			// Defaults to swallowing the client-area click that triggers auto close-up.
			DropDown( owner,
				dropdownControl,
				editControl,
				closeUpHandler,
				exclusionArea,
				dropDownSize,
				location,
				alignRight,
				clearExisting,
				autoCloseUp,
				ignoreClicksInExclusionArea,
				dropDownPosition,
				true );
		}

		/// <summary>
		/// Shows a dropdown.
		/// </summary>
		/// <param name="owner">This is the editor which will own the drop down.</param>
		/// <param name="dropdownControl">This is the actual control being dropped down.</param>
		/// <param name="editControl">The edit control.</param>
		/// <param name="closeUpHandler">This is the delegate that should be run when the dropdown closes.</param>
		/// <param name="exclusionArea">This is the screen area that the dropdown should not overlay.</param>
		/// <param name="dropDownSize">The size of the dropdown control.</param>
		/// <param name="location">The location that the dropdown must go.</param>
		/// <param name="alignRight">This tells the dropdown whether it's supposed to align itself to the right hand side of the exclusion area or the left side.</param>
		/// <param name="clearExisting">If true, the dropdown manager will close off any existing dropdowns before opening this one.  If it's false, it just opens another dropdown.</param>
		/// <param name="autoCloseUp">This tells the dropdown whether it should close when the user clicks outside it.</param>
		/// <param name="ignoreClicksInExclusionArea">This tells the dropdown manager whether it should ignore any clicks in the exclusion area.</param>
		/// <param name="dropDownPosition"></param>
		/// <param name="eatMouseMessageOnAutoCloseup"></param>
		static public void DropDown( 
			Control owner, 
			Control dropdownControl,
			Control editControl,
			EventHandler closeUpHandler,
			Rectangle exclusionArea,
			Size dropDownSize,
			Point location,
			bool alignRight,
			bool clearExisting,
			bool autoCloseUp,
			bool ignoreClicksInExclusionArea,
			DropDownPosition dropDownPosition, 
			bool eatMouseMessageOnAutoCloseup )
		{
			// clearExisting closes the whole chain unless the owner sits on a DropDownForm. In
			// that case the new dropdown nests on top of the existing chain.
			if (s_Instance != null)
			{
				if (clearExisting)
					DropDownManager.ClosedropDownHelperChecked(owner);
			}

			// m_AutoCloseUp is static, so the latest call's value applies to every manager in the
			// chain.
			m_AutoCloseUp = autoCloseUp;

			// The current head is passed as the master, which makes the new manager the newest
			// link. Setup can close every dropdown and return early if a permission check fails or
			// no top-level control is found.
			s_Instance = new DropDownManager( owner, dropdownControl, editControl, closeUpHandler, s_Instance, exclusionArea, dropDownSize, location, alignRight, ignoreClicksInExclusionArea, dropDownPosition, eatMouseMessageOnAutoCloseup );
			s_Instance.Setup();

			// Add a handler for when the application exits so that the helper form can be disposed.
			if ( !m_MonitoredApplicationExit )
			{
				// Hook up the event handler.
				//
				m_MonitoredApplicationExit = true;
				// Subscribed once per process. On exit, the hidden helper form used for deferred
				// filter removal is disposed.
				Application.ApplicationExit += new EventHandler( OnMonitoredApplicationExit );
			}
		}

		/// <summary>
		/// Closes the opened drop-downs unless the control is on a drop-down form.
		/// </summary>
		/// <param name="control"></param>
		static private void ClosedropDownHelperChecked(Control control)
		{
			// Any failure, including a null control or a denied assert, closes the whole chain as
			// a fallback.
			try
			{
				UIPermission permissionFormObjectWindowFocus = new UIPermission( UIPermissionWindow.SafeTopLevelWindows );
				// Lets FindForm run with this permission; the finally block reverts the assert on
				// every path.
				permissionFormObjectWindowFocus.Assert();

				Form form = control.FindForm();
				if ( form as DropDownForm == null )
				{
					DropDownManager.ClosedropDownHelper(null);
				}
			}
			catch
			{
				DropDownManager.ClosedropDownHelper(null);
			}
			finally
			{
				// revert assert on UI permissions
				CodeAccessPermission.RevertAssert();
			}
		}

		/// <summary>
		/// This method hides the dropdown for the specified control.  Else.. all dropdowns are
		/// removed from display but still maintained in the dropdown "chain".
		/// </summary>
		/// <param name="owner"></param>
		static public void HideDropDown(Control owner)
		{
			// Hidden managers stay in the chain and keep their filters. A null owner hides only
			// the newest dropdown; a given owner hides every manager in the chain with that owner.
			if (s_Instance != null)
			{
				if (owner == null || owner == s_Instance.m_Owner )
					s_Instance.Hide();

				DropDownManager tmp = s_Instance;
				while (tmp.m_MasterDropDownManager != null)
				{
					tmp = tmp.m_MasterDropDownManager;
					if ( owner == tmp.m_Owner )
						tmp.Hide();
				}
			}
		}

		/// <summary>
		/// Method that reshows a dropdown this is hidden.
		/// </summary>
		/// <param name="owner"></param>
		static public void UnHideDropDown(Control owner)
		{
			// Mirrors HideDropDown: a null owner reshows only the newest dropdown, and a given
			// owner reshows every manager with that owner.
			if (s_Instance != null)
			{
				if (owner == null || owner == s_Instance.m_Owner )
					s_Instance.UnHide();

				DropDownManager tmp = s_Instance;
				while (tmp.m_MasterDropDownManager != null)
				{
					tmp = tmp.m_MasterDropDownManager;
					if ( owner == tmp.m_Owner )
						tmp.UnHide();
				}
			}
		}
		#region SuspendAutoCloseupRestoreAutoCloseup - ONLY USED "INTERNALLY"

		/// <summary>
		/// Screen position of the last click that would have closed a dropdown while auto close-up
		/// was suspended, or Point.Empty if there was none.
		/// </summary>
		private static Point m_LastMouseLocation = Point.Empty;

		/// <summary>
		/// Turn auto close up behavior back on.
		/// Returns the mouse position remembered while auto close up was suspended.
		/// </summary>
		public static Point ResumeAutoCloseUp()
		{
			// The position is cleared before returning, so each suspended click is reported only
			// once.
			m_InhibitAutoCloseUp = false;

			Point mousePosition = m_LastMouseLocation;

			m_LastMouseLocation = Point.Empty;

			return mousePosition;
		}

		/// <summary>
		/// Turn off autoCloseup and remember last mouse position of a click that would have closed the dropdown.
		/// </summary>
		public static void SuspendAutoCloseUp()
		{
			// Clears any stale position so that only clicks made during this suspension are
			// reported.
			m_LastMouseLocation = Point.Empty;

			m_InhibitAutoCloseUp = true;
		}
		#endregion // SuspendAutoCloseupRestoreAutoCloseup - ONLY USED "INTERNALLY"

		/// <summary>
		/// Subscribers always receive a null sender.
		/// </summary>
		internal static void RaiseActivationChanged( DropDownManager.ActivationChangedEventArgs e )
		{
			// propagate the event
			//
			if (null != s_ActivationChanged)
				s_ActivationChanged( null, e );
		}

		/// <summary>
		/// Disposes the helper form so it does not outlive the application; BeginInvokeHelperForm
		/// creates a new one if it is needed again.
		/// </summary>
		private static void OnMonitoredApplicationExit( object sender, EventArgs e )
		{
			if ( null != m_dummyForm )
			{
				m_dummyForm.Dispose();
				m_dummyForm = null;
			}
		}

		/// <summary>
		/// Hidden form whose constructor creates its window handle, so BeginInvoke can post to it
		/// even though it is never shown. It is created on first use.
		/// </summary>
		private static Form BeginInvokeHelperForm
		{
			get
			{
				if ( null == m_dummyForm )
					m_dummyForm = new HelperForm();

				return m_dummyForm;
			}
		}

		/// <summary>
		/// Returning true consumes the message. This filter returns true only for a closing
		/// client-area button-down when m_EatMouseMessageOnAutoCloseup is set; every other path
		/// returns false.
		/// </summary>
		bool System.Windows.Forms.IMessageFilter.PreFilterMessage(ref Message msg)
		{		
			// Filter out every message while the message filter
			// is about to be removed.
			//
			if ( this.m_isMessagesDisabled )
				return false;

			if (!m_isDroppedDown)
				return false;

			switch (msg.Msg)
			{
				// Application or MDI child activation closes this dropdown and any newer ones,
				// even when auto close-up is off.
				case (int)0x1C: // WM_ACTIVATEAPP
				case (int)0x222: // WM_MDIACTIVATE
					DropDownManager.CloseDropDown( this.m_Owner );
					return false;
			}


			// If user hasn't specified a click outside performs a closeup then return.
			//
			if ( !m_AutoCloseUp )
				return false;
		
			// Stops before the Handle reads below, because reading the Handle of a disposed
			// control throws.
			if ( m_EditControl.IsDisposed )
				return false;

			// Return if the message sent to the edit or one of its children.
			//
			if ( msg.HWnd == m_EditControl.Handle )
				return false;

			if ( m_DropDownControl != null && msg.HWnd == m_DropDownControl.Handle )
				return false;

			// Recursively searches the whole child tree of the edit control on every message that
			// reaches this point.
			if ( !m_EditControl.IsDisposed && this.IsChildOf( m_EditControl, msg.HWnd ) )
				return false;

			bool returnCode				= false;
			bool close = false;

			switch (msg.Msg)
			{
				// Handle right and left mouse down messages
				//
				case (int)0x201: // WM_LBUTTONDOWN
				case (int)0x204: // WM_RBUTTONDOWN

                    // If the click is in the exclusion area and such clicks are to be ignored then return.
                    //
                    if (this.m_IgnoreClicksInExclusionRect && this.m_ExclusionScreenRect.Contains(Control.MousePosition))
                        return false;

					// clicks on the dropdown form itself don't close it
					//
					if ( m_FormToBeDisplayed != null && msg.HWnd == m_FormToBeDisplayed.Handle )
						return false;

					// Only client-area button-downs can be swallowed. Non-client clicks, such as
					// on a title bar, close the dropdown but always reach their window.
					close = true;
					returnCode = this.m_EatMouseMessageOnAutoCloseup;
					break;
				case (int)0xA1: // WM_NCLBUTTONDOWN
				case (int)0xA4: // WM_NCRBUTTONDOWN
				case (int)0xA7: // WM_NCMBUTTONDOWN
					close = true;
					break;
			}

			if ( close )
			{
				// if we're supposed to suspend closeup, save off the mouse position
				//
				if ( DropDownManager.m_InhibitAutoCloseUp )
				{
					// While close-up is suspended, the click is recorded for ResumeAutoCloseUp and
					// passed on, even if swallowing was requested.
					DropDownManager.m_LastMouseLocation = Control.MousePosition;
					returnCode = false;
				}
				else
				{
					// close our dropdown
					//
					DropDownManager.CloseDropDown( this.m_Owner );

					// go through any dropdowns in our chain and close down any the
					// user clicked outside of
					//
					while ( DropDownManager.s_Instance != null )
					{
						// After this manager and any newer ones close, s_Instance is the next
						// older dropdown. Each older one also closes unless the mouse is on its
						// popup, or on its exclusion area with ignore set. Example: with B nested
						// over A and a click on A's popup, B closes, then A's rectangle contains
						// the mouse and A stays open.
						if ( DropDownManager.s_Instance.ActualPopupRect.Contains( Control.MousePosition ) )
							break;
						else if ( DropDownManager.s_Instance.ExclusionScreenRect.Contains( Control.MousePosition ) &&
							DropDownManager.s_Instance.m_IgnoreClicksInExclusionRect )
							break;
						else
							DropDownManager.CloseDropDown( DropDownManager.s_Instance.m_Owner );
					}
				}
			}
			// otherwise, do nothing

			return returnCode;
		}		

		// sets up our dropdown window
		private void Setup()
		{
			// Permissions are only asserted for our own controls.
			//
			bool isOwnControl = m_EditControl != null && Infragistics.Shared.DisposableObject.HasSamePublicKey(m_EditControl.GetType());

			// Controls from this assembly family get AllWindows asserted; other controls must
			// already hold it. A denial goes to the catch block, which closes every dropdown and
			// leaves this one not dropped down.
			try
			{
				// check permissions
				UIPermission permissionFormObjectWindowFocus = new UIPermission( UIPermissionWindow.AllWindows );
				if (isOwnControl)
					permissionFormObjectWindowFocus.Assert();
				else
					permissionFormObjectWindowFocus.Demand();


				// Setup top level control
				//
				DropDownManager dropDownManager = this;
                // Nested dropdowns use the top-level control of the oldest manager's owner, so the
                // whole chain shares one window.
                while (dropDownManager.m_MasterDropDownManager != null)
                    dropDownManager = dropDownManager.m_MasterDropDownManager;

				m_TopLevelControl = GetTopParentControl( dropDownManager.m_Owner );

				// Thrown so that an owner with neither a form nor a parent reaches the shared
				// catch path.
				if ( null == m_TopLevelControl )
					throw new NullReferenceException();

				if (isOwnControl)
					CodeAccessPermission.RevertAssert();
			}
			catch
			{
				DropDownManager.CloseDropDown( null );
				return;
			}		

			// m_ParentControl must be set before UpdateSize, which converts coordinates against it
			// when no form exists.
			m_ParentControl = m_FormToBeDisplayed;

			if ( m_ParentControl == null )
				m_ParentControl = m_TopLevelControl;

			// Sizes and places the form, or sets the edit control's location, before the control
			// moves to its new parent.
			UpdateSize();

			// Now add control
			//
			try
			{
				new UIPermission( UIPermissionWindow.AllWindows ).Assert();
				// Reading Parent under the assert; a failure leaves m_OldParent null.
				m_OldParent = m_EditControl.Parent;
				CodeAccessPermission.RevertAssert();
			}
			catch
			{
			}
			// Hidden while it moves to the new parent; both branches below make it visible again.
			m_EditControl.Visible = false;
			m_EditControl.Parent = this.m_ParentControl;

			// If top level is being used then cofigure form
			//
			if ( m_FormToBeDisplayed != null )
			{
				// Give the control the full form area
				//
				m_EditControl.Visible = true;
				// Fill docking makes the edit control take the form size set by UpdateSize.
				m_EditControl.Dock = DockStyle.Fill;
				m_FormToBeDisplayed.PerformLayout();

				// Ensure that things are visible even when exceptions occur
				//
				try
				{
					SecurityPermission permUnmanagedCode = new SecurityPermission( System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode );
					if (isOwnControl)
						permUnmanagedCode.Assert();
					else
						permUnmanagedCode.Demand();

					// The popup is topmost only if its owner form is topmost, so it stays above a
					// topmost owner without being topmost otherwise.
					bool isTopMost = DropDownManager.IsTopMost( this.m_FormToBeDisplayed.Owner );
					// ShowForm shows the form without activating it, so the owner keeps focus.
					ShowForm( m_FormToBeDisplayed, m_ActualPopupRect.Location, isTopMost );

					if (isOwnControl)
						CodeAccessPermission.RevertAssert();				
				}
				catch ( Exception )
				{
					// Fallback when the native calls fail. Visible = true can activate the form,
					// so focus is given back to the top-level control afterwards.
					if ( DropDownManager.IsTopMost( this.m_FormToBeDisplayed.Owner ) )
						this.m_FormToBeDisplayed.TopMost = true;

					m_FormToBeDisplayed.Visible = true;

					try
					{
						this.m_TopLevelControl.Focus();
					}
					catch
					{
					}
				}
			}
			else
			{
				m_EditControl.Visible = true;
				m_EditControl.BringToFront();
			}

			// The filter is registered only once per manager. Failures are swallowed, which leaves
			// the dropdown open without click-outside closing.
			if ( !this.m_messageHooked )
			{				
				try
				{
					if (isOwnControl)
					{
						PermissionSet perms = new PermissionSet(null);
						perms.AddPermission(new SecurityPermission(SecurityPermissionFlag.UnmanagedCode));
						perms.AddPermission(new UIPermission(UIPermissionWindow.AllWindows));
						perms.Assert();
					}
					else
					{
						SecurityPermission permAssert = new SecurityPermission(System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode);
						permAssert.Assert();
					}
			
					Application.AddMessageFilter(this);
					this.m_messageHooked = true;
					this.m_isMessagesDisabled = false;

					CodeAccessPermission.RevertAssert();
				}
				catch{}
			}

		
			// The owner form's Deactivate and Closed events both go to Owner_Deactivate. Closing
			// unhooks them using the same top-level lookup.
			Form form = m_TopLevelControl as Form;
			if ( null != form )
			{
				form.Deactivate += new EventHandler( this.Owner_Deactivate );
				form.Closed += new EventHandler( this.Owner_Deactivate );
			}
			// Set last, so a Setup that returned early leaves the flag false and Closing then
			// skips that manager.
			m_isDroppedDown = true;
		}

		// This function is called when something needs to be minimally updated.
		// for example if the dropdown size changes, or we need to reposition based
		// on a changed exclusion rect
		private void UpdateSize()
		{
			// First ensure at least a 1x1 rect
			//
			Rectangle exclArea;
			
			// Without an exclusion area, a 2 by 2 rectangle at the requested location is the area
			// passed to GetDeskTopWorkArea.
			if (m_ExclusionScreenRect.IsEmpty)
				exclArea = new Rectangle( m_OriginalRequestedScreenRect.Location, new Size(2,2));
			else
				exclArea = m_ExclusionScreenRect;


			// Get the desk top work area ( the part that's not hidden by the TaskBar )
			//
			Rectangle deskTopWorkArea = Infragistics.Win.UIElement.GetDeskTopWorkArea( exclArea );

			// Always starts from the requested rectangle, so earlier clipping never accumulates.
			m_ActualPopupRect = m_OriginalRequestedScreenRect;
			
			// For left-of placement or right alignment, the requested X becomes the right edge.
			// Example: X 500 and width 200 give a popup from 300 to 500.
			if ( m_DropDownPosition == DropDownPosition.LeftOfExclusionRect || this.m_AlignRight )
				m_ActualPopupRect.X -= m_OriginalRequestedScreenRect.Width;

			// Convert to cordinate system depending on top level control		
			Rectangle actualExclArea = m_ExclusionScreenRect;
			// Without a form, all rectangles move into parent client coordinates. The work area is
			// also clipped to the parent's client rectangle, so the popup stays inside the hosting
			// window.
			if ( null == m_FormToBeDisplayed )
			{
				m_ActualPopupRect = m_ParentControl.RectangleToClient( m_ActualPopupRect );
				actualExclArea = m_ParentControl.RectangleToClient( m_ExclusionScreenRect );
				deskTopWorkArea = m_ParentControl.RectangleToClient( deskTopWorkArea );
				deskTopWorkArea.Intersect( m_ParentControl.ClientRectangle );
			}
			
			// A popup that already fits inside the work area is kept exactly as requested.
			if ( !deskTopWorkArea.Contains( m_ActualPopupRect ) )
			{									
				// Size is clamped first so the shifts below can fit the popup. Example: a popup
				// 1000 high in a work area 768 high becomes 768 high.
				m_ActualPopupRect.Height = Math.Min( m_ActualPopupRect.Height, deskTopWorkArea.Height );
				m_ActualPopupRect.Width = Math.Min( m_ActualPopupRect.Width, deskTopWorkArea.Width );

				// With no exclusion area, the popup is only shifted vertically. Otherwise the
				// position mode chooses how to move it around the anchor.
				if ( actualExclArea.IsEmpty )
				{
					// Just try to shift onto screen

					if ( m_ActualPopupRect.Bottom > deskTopWorkArea.Bottom )
						m_ActualPopupRect.Y = deskTopWorkArea.Bottom - m_ActualPopupRect.Height;
					else if( m_ActualPopupRect.Top < deskTopWorkArea.Top )
						m_ActualPopupRect.Y = deskTopWorkArea.Top;
				}
				else if ( m_DropDownPosition == DropDownPosition.BelowExclusionRect )
				{
					// If going off bottom
					//
					if ( m_ActualPopupRect.Bottom > deskTopWorkArea.Bottom )
					{
						// Is Up the best option?
						//
						if ( actualExclArea.Top - deskTopWorkArea.Top > deskTopWorkArea.Bottom - actualExclArea.Bottom )
						{
							// Well only go up as far as we should
							//
							m_ActualPopupRect.Height = Math.Min( m_ActualPopupRect.Height, actualExclArea.Top - deskTopWorkArea.Top );

							// Then Position
							//
							m_ActualPopupRect.Y = actualExclArea.Top - m_ActualPopupRect.Height;
						}
						else
						{
							// The below case flips above only when there is more room above.
							// Example: with a work area from 0 to 768, an exclusion area at 600 to
							// 620 and a popup 300 high, there are 600 pixels above and 148 below,
							// so the popup keeps height 300 at Y 300. With the anchor at 100 to
							// 120, it stays below and is cut to 648 high.
							m_ActualPopupRect.Height = deskTopWorkArea.Bottom - actualExclArea.Bottom;
						}
					}
				}
				else if (  m_DropDownPosition == DropDownPosition.LeftOfExclusionRect )
				{

					// Flips to the right side only if there is more room to the right of the
					// exclusion area; otherwise the popup is left partly off the left edge.
					if ( m_ActualPopupRect.Left < deskTopWorkArea.Left )
					{
						// If on left but not right, go right
						//
						if ( ( deskTopWorkArea.Right - actualExclArea.Right ) > ( actualExclArea.Left - deskTopWorkArea.Left ) )
						{
							m_ActualPopupRect.X = actualExclArea.Right;
						}
					}
				}
				else if (  m_DropDownPosition == DropDownPosition.RightOfExclusionRect )
				{
					// Mirror of the left-of case: flips to the left only when there is more room
					// there.
					if ( m_ActualPopupRect.Right > deskTopWorkArea.Right )
					{
						// If on right putting left is better, go left
						//
						if ( ( actualExclArea.Left  - deskTopWorkArea.Left ) > ( deskTopWorkArea.Right - actualExclArea.Right ) )
						{
							m_ActualPopupRect.X = actualExclArea.Left - m_ActualPopupRect.Width;
						}
					}
				}

				// Shift horizontally onto the screen when dropping below the exclusion area
				//
				if ( this.m_DropDownPosition == DropDownPosition.BelowExclusionRect )
				{
					// Below placement is pushed back inside horizontally, testing the right edge
					// first.
					if ( m_ActualPopupRect.Right > deskTopWorkArea.Right )
					{
						m_ActualPopupRect.X = deskTopWorkArea.Right - m_ActualPopupRect.Width;
					}
					else if ( m_ActualPopupRect.Left < deskTopWorkArea.Left )
					{
						m_ActualPopupRect.X = deskTopWorkArea.Left;
					}
				}

				// Do one last vertical shift if possible
				//
				if ( m_DropDownPosition == DropDownPosition.LeftOfExclusionRect || 
					 m_DropDownPosition == DropDownPosition.RightOfExclusionRect )
				{
					if( m_ActualPopupRect.Bottom > deskTopWorkArea.Bottom )
					{
						int offset = m_ActualPopupRect.Bottom - deskTopWorkArea.Bottom;
						// Side placements move up by the overflow, but never above 0. Example: a
						// bottom at 800 with the work area ending at 768 moves Y up by 32.
						m_ActualPopupRect.Y = Math.Max( 0, m_ActualPopupRect.Y - offset );
					}
				}
			}
			
			// Now apply new rect to controls
			//
			if ( null == m_FormToBeDisplayed )
			{
				// Without a form, the control is positioned in its new parent's client
				// coordinates.
				m_EditControl.Location = m_ActualPopupRect.Location;
				m_EditControl.Size = m_ActualPopupRect.Size;	
			}
			else
			{
				m_FormToBeDisplayed.Size = m_ActualPopupRect.Size;
				m_FormToBeDisplayed.Location = m_ActualPopupRect.Location;
				// Lays out the form again so the docked edit control follows the new size.
				m_FormToBeDisplayed.PerformLayout();
			}
		}

		private void ShowForm( Form form, Point location, bool preserveTopMost )
		{

			const int HWND_TOPMOST = -1;
			const int SWP_NOSIZE = 0x0001;
			const int SWP_NOACTIVATE = 0x0010;
			// With 0 the window goes to the top of the non-topmost order. With HWND_TOPMOST it
			// joins the topmost band.
			int newTopMostVal = preserveTopMost ? HWND_TOPMOST : 0;
			// SWP_NOSIZE keeps the size set by UpdateSize, and SWP_NOACTIVATE keeps the owner
			// active.
			NativeMethods.SetWindowPos( (int) form.Handle, newTopMostVal, location.X, location.Y, 0, 0, SWP_NOSIZE | SWP_NOACTIVATE );
			// Shows the window without taking activation.
			NativeMethods.ShowWindow( (int) form.Handle, /* SHOWNOACTIVATE*/ 8 );

		}

		private void CreateDropDownForm()
		{
			try
			{
				// Borderless form with no taskbar entry and a manual start position, so the
				// location from UpdateSize is used. It is owned by the owner's top-level form.
				// Disposal from elsewhere closes this dropdown through FormDisposedDelegate.
				m_FormToBeDisplayed = new DropDownForm( this );
				m_FormToBeDisplayed.Visible = false;
				m_FormToBeDisplayed.Owner = this.GetTopParentControl( m_Owner ) as Form;
				m_FormToBeDisplayed.MaximizeBox = false;
				m_FormToBeDisplayed.MinimizeBox = false;
				m_FormToBeDisplayed.ControlBox = false;
				m_FormToBeDisplayed.MinimumSize = new Size( 1, 1 );
				m_FormToBeDisplayed.FormBorderStyle = FormBorderStyle.None;
				m_FormToBeDisplayed.ShowInTaskbar = false;
				m_FormToBeDisplayed.StartPosition = FormStartPosition.Manual;
				m_FormToBeDisplayed.Disposed += new EventHandler( this.FormDisposedDelegate );
			}
			catch ( Exception )
			{
				// On failure the form stays null, and Setup parents the edit control to the
				// top-level control instead.
				if ( null != m_FormToBeDisplayed )
				{				
					m_FormToBeDisplayed.Dispose();
					m_FormToBeDisplayed = null;
				}
			}
		}

		// shuts down our dropdown window
		private void Closing()
		{
			// Later calls do nothing once the first call has cleared the flag.
			if (!m_isDroppedDown)
				return;
						
			m_isDroppedDown = false;
					   
			Control topLevelControl = null;

			// Closing can be reached from inside PreFilterMessage, so the filter is only disabled
			// here and is removed later through the helper form's message loop.
			this.ScheduleMessageFilterRemoval();
			
			try
			{
				new UIPermission( UIPermissionWindow.AllWindows ).Assert();			

                DropDownManager dropDownManager = this;
                while (dropDownManager.m_MasterDropDownManager != null)
                    dropDownManager = dropDownManager.m_MasterDropDownManager;

				// Uses the same top-level lookup as Setup, so the handlers removed below match the
				// ones added there.
				topLevelControl = GetTopParentControl( dropDownManager.m_Owner );

				CodeAccessPermission.RevertAssert();
			}
			catch
			{
			}			

			Form form = topLevelControl as Form;
			if ( null != form )
			{
				form.Deactivate -= new EventHandler( this.Owner_Deactivate );
				form.Closed -= new EventHandler( this.Owner_Deactivate );
			}

			if (m_FormToBeDisplayed != null)
			{
				// Unhooked before the form is disposed below, so that disposal does not call
				// CloseDropDown again.
				m_FormToBeDisplayed.Disposed -= new EventHandler(this.FormDisposedDelegate);
				m_FormToBeDisplayed.Hide();
				// Clears fill docking before the control goes back to its old parent.
				m_EditControl.Dock = DockStyle.None;
			}

			m_EditControl.Visible = false;

			// Ensure that we can reparent the control even with secure webcontrols.
			//
			try
			{
				new UIPermission( UIPermissionWindow.AllWindows ).Assert();
				// Returns the edit control to the parent it had before Setup.
				m_EditControl.Parent = m_OldParent;
				CodeAccessPermission.RevertAssert();
			}
			catch{}

			if ( null != m_FormToBeDisplayed )
			{
				// Disposing the form also removes its handlers on any tracked owned window.
				m_FormToBeDisplayed.Dispose();
				m_FormToBeDisplayed = null;
			}

			if ( null != topLevelControl )
			{
				// Forces an immediate repaint of the area the popup uncovered.
				topLevelControl.Update();
			}		

			if ( null != CloseUp )
			{
				try
				{
					// The sender is this manager. A handler exception still reaches the caller
					// after the finally block runs.
					CloseUp( this, new EventArgs() );
				}
				finally
				{
					// Remove the closeup delegate completely.
					CloseUp -= m_dToClose;

					if (DropDownManager.s_Instance == this)
					{
						DropDownManager.s_Instance = null;
					}
				}
			}


			// Makes the previous dropdown the head. Example: closing B in the chain A then B
			// leaves A as s_Instance.
			s_Instance = m_MasterDropDownManager;

			// Make sure that the remaining dropdown manager filters messages again.
			//
			if ( null != s_Instance)
			{
				DropDownManager ddManager = s_Instance;
				// Re-registers the filter of the manager that is now newest if it is not hooked,
				// so that dropdown again closes on outside clicks.
				if ( !ddManager.m_messageHooked )
				{
					try
					{
						// Clears any assert still active in this frame, because a second Assert in
						// the same frame throws.
						CodeAccessPermission.RevertAssert();
						SecurityPermission permAssert = new SecurityPermission(System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode);
						permAssert.Assert();
						Application.AddMessageFilter( ddManager );
						ddManager.m_messageHooked = true;
						ddManager.m_isMessagesDisabled = false;
					}
					catch{}
				}
			}
		}

		/// <summary>
		/// Depth-first search of the control tree. Reading Handle creates a handle for any child
		/// that has none yet.
		/// </summary>
		private bool IsChildOf( Control parent, IntPtr childHwnd )
		{
			for ( int i = 0; i < parent.Controls.Count; i++ )
			{
				Control child = parent.Controls[i];
				if ( childHwnd == child.Handle )
				{
					return true;
				}
				else if ( IsChildOf( child, childHwnd ) )
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Invoked when the dropdown form gets disposed.
		/// </summary>
		/// <param name="sender">Sender</param>
		/// <param name="e">Empty event args</param>
		private void FormDisposedDelegate( object sender, EventArgs e )
		{
			// Closes this dropdown and any newer ones in the chain.
			DropDownManager.CloseDropDown( this.m_Owner );
		}

		/// <summary>
		/// Invoked when the owner form gets deactivated or closed.
		/// </summary>
		/// <param name="sender">Sender</param>
		/// <param name="e">Empty event args</param>
		private void Owner_Deactivate( object sender, EventArgs e )
		{
			const int GW_OWNER = 4;

			try
			{
				SecurityPermission permUnmanagedCode = 
					new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );

				UIPermission permAllWindows = new UIPermission( UIPermissionWindow.AllWindows );
			
				PermissionSet permissionSet = new PermissionSet( null );
				permissionSet.AddPermission( permUnmanagedCode );
				permissionSet.AddPermission( permAllWindows );

				// Covers the native window queries below; the RevertAssert call further down is
				// reached only on the fall-through path.
				permissionSet.Assert();
				
				// Get the window which is activated after 
				// this form is deactivated.
				//
				IntPtr currentHandle = NativeMethods.GetForegroundWindow();

				// Walk the owner windows of the top-level control.
				//
				Control topControl = this.GetTopParentControl( this.m_Owner );

				IntPtr controlHandle = ( null == topControl ) ? IntPtr.Zero : topControl.Handle;
				IntPtr parentHandle  = ( null == topControl ) ? 
					IntPtr.Zero : NativeMethods.GetWindow( controlHandle, GW_OWNER );

				// Climbs the owner chain from the owner's top-level window. If the foreground
				// window is a window in that chain below the last owner, the dropdown stays open.
				// When the loop ends, controlHandle is the root owner, which is checked next.
				while ( IntPtr.Zero != parentHandle )
				{
					if ( controlHandle == currentHandle )
					{
						// This form is getting activated. Return.
						//
						return;
					}

					controlHandle = parentHandle;
					parentHandle = NativeMethods.GetWindow( controlHandle, GW_OWNER );
				}
				
				// Check if either this form or the form owning the dropdown
				// is activated. If so, keep the dropdown open.
				//
				if ( Form.ActiveForm == this.m_FormToBeDisplayed	|| 
					 Form.ActiveForm == this.GetTopParentControl( this.m_Owner )	||
					 this.m_FormToBeDisplayed.Handle == currentHandle ||
					 controlHandle == currentHandle
					)
				{
                    // Keeps the dropdown open when the dropdown form or the owner's top-level form
                    // is active, or when the foreground window is the dropdown form or the root
                    // owner.
                    return;
				}

                CodeAccessPermission.RevertAssert();
			}
			catch
			{
				// Nothing we can do about it. Just close the dropdown and
				// return.
				//
			}

			// Reached when no window in the owner chain is in the foreground, and also when any
			// call above throws.
			DropDownManager.CloseDropDown( this.m_Owner );
		}

		/// <summary>
		/// Returns the actual (clipped) screen rectangel where the dropdown is located.
		/// </summary>
		private Rectangle ActualPopupRect 
		{
			get
			{
				// Without a form, the stored rectangle is in parent client coordinates and is
				// converted to screen coordinates here. If the parent is disposed, the raw
				// rectangle is returned.
				if ( null == m_FormToBeDisplayed && !this.m_ParentControl.IsDisposed )
					return m_ParentControl.RectangleToScreen( m_ActualPopupRect );

				return m_ActualPopupRect;
			}
		}

		/// <summary>
		///  Returns the customers requested ( non clipped ) screen rectangle for the popup
		/// </summary>
		private Rectangle OriginalRequestedScreenRect
		{
			get 
			{ 
				return m_OriginalRequestedScreenRect; 
			}
		}
	
		private Rectangle ExclusionScreenRect 
		{
			get
			{
				return m_ExclusionScreenRect;
			}
			set
			{
				// Only stores the value; it does not reposition the popup.
				m_ExclusionScreenRect = value;
			}
		}

		/// <summary>
		/// Adds our message filter.
		/// </summary>
		internal void InstallMessageFilter()
		{
			// Hook up messages
			if ( !this.m_messageHooked )
			{
				// Same registration as in Setup, but only unmanaged code permission is asserted.
				try
				{
					SecurityPermission permAssert = new SecurityPermission(System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode);
					permAssert.Assert();
					Application.AddMessageFilter( this );
					this.m_messageHooked = true;
					this.m_isMessagesDisabled = false;
					CodeAccessPermission.RevertAssert();
				}
				catch{}
			}
		}

		/// <summary>
		/// Disables our message filter and removes it asynchronously.
		/// </summary>
		internal void ScheduleMessageFilterRemoval()
		{
			// Unhook messages
			if ( this.m_messageHooked )
			{
				// The filter goes quiet immediately, and its actual removal is posted to the
				// helper form to run after the current message.
				this.m_isMessagesDisabled = true;
				BeginInvokeHelperForm.BeginInvoke( new MethodInvoker( this.RemoveMessageFilter ) );
			}
		}

		/// <summary>
		/// Removes our message filter.
		/// </summary>
		internal void RemoveMessageFilter()
		{
			// Unhook messages
			//
			if ( this.m_messageHooked )
			{
				try
				{
					SecurityPermission permAssert = new SecurityPermission(System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode);
					permAssert.Assert();
					// Resets both flags so a later InstallMessageFilter or Closing can register
					// the filter again.
					Application.RemoveMessageFilter( this );
					this.m_messageHooked = false;
                    this.m_isMessagesDisabled = false;
					CodeAccessPermission.RevertAssert();
				}
				catch { }
			}
		}

		/// <summary>
		/// Hides the dropdown view so that the dropdown is no longer visible.
		/// If this dropdown manager is not visible then the dropdown view will 
		/// not be accessible until the dropdown becomes visible again. The 
		/// dropdown manager is still in the dropdown manager chain so all
		/// Hide and UnHide commands will apply.
		/// </summary>
		private void Hide()
		{
			// Hides the form or control but leaves it in the chain. Its filter stays registered
			// and keeps processing messages.
			if (m_FormToBeDisplayed != null)
				m_FormToBeDisplayed.Hide();
			else
				m_EditControl.Hide();
		}

		/// <summary>
		/// For any dropdown managers that were previously hidden, this
		/// method re-displays the dropdown view.
		/// </summary>
		private void UnHide()
		{
			if (m_FormToBeDisplayed == null)
				m_EditControl.Show();
			else
			{
				// Ensure that things are visible even when exceptions occur
				//
				try
				{
					new SecurityPermission( System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode ).Assert();
        
					// Reshows the form at the last computed location with the same topmost rule as
					// Setup. If that fails, only the edit control is shown.
					bool isTopMost = this.m_FormToBeDisplayed != null && DropDownManager.IsTopMost( this.m_FormToBeDisplayed.Owner );
					ShowForm( m_FormToBeDisplayed, m_ActualPopupRect.Location, isTopMost );
				}
				catch ( Exception )
				{
					m_EditControl.Show();
				}
			}
		}

		/// <summary>
		/// This function tries to find the top level / owner control that will be used as the standard parent for all
		/// drop downs
		/// </summary>
		private Control GetTopParentControl( Control control )
		{
			// First try control's form
			//
			Control formControl = control.FindForm();
			// The control's form is used first. Otherwise the method climbs to the outermost
			// ancestor; for example, a control in a panel inside a parentless container returns
			// that container. A control with no form and no parent gives null, which Setup treats
			// as failure.
			if ( formControl != null )
				return formControl;

			// If no form, find top most parent
			//
			Control parent = control;
			while ( parent.Parent != null )
			{
				if ( parent.Parent.Parent == null )
					return parent.Parent; // found
				parent = parent.Parent;
			}

			// As a last fallback return null
			//
			return null;
		}

		internal static bool IsTopMost( Form form )
		{
			if ( null == form )
				return false;

			// With a handle, reads the live WS_EX_TOPMOST style; without one, falls back to the
			// TopMost property.
			if ( form.IsHandleCreated )
				return DropDownManager.IsHandleTopMostInternal( form.Handle );
			else
				return form.TopMost;
		}

		private static bool IsHandleTopMostInternal( IntPtr hwnd )
		{
			const int GWL_EXSTYLE = -20;
			const int WS_EX_TOPMOST = 0x0008;

			int exStyle = NativeMethods.GetWindowLong( hwnd, GWL_EXSTYLE );
			// Any set WS_EX_TOPMOST bit in the extended style counts as topmost.
			return ( ( exStyle & WS_EX_TOPMOST ) != 0 );
		}

        #region Nested type: ActivationChangedEventArgs

        /// <summary>
        /// Immutable record of one activation change, passed to ActivationChanged subscribers; its
        /// fields are set only in the constructor.
        /// </summary>
        public sealed class ActivationChangedEventArgs : EventArgs
		{
			private int m_hookCode;
			private ActivationChangeType m_type;
			private IntPtr m_hwndActivated;
			private IntPtr m_hwndDeactivated;

			public ActivationChangedEventArgs( int hookCode, ActivationChangeType type, IntPtr hwndActivated, IntPtr hwndDeactivated )
			{
				m_hookCode = hookCode;
				m_type = type;
				m_hwndActivated = hwndActivated;
				m_hwndDeactivated = hwndDeactivated;
			}

			public int HookCode
			{
				get { return m_hookCode; }
			}

			public ActivationChangeType Type
			{
				get { return m_type; }
			}

			public System.IntPtr HwndActivated
			{
				get { return m_hwndActivated; }
			}

			public System.IntPtr HwndDeactivated
			{
				get { return m_hwndDeactivated; }
			}
		}
        #endregion //ActivationChangedEventArgs

        /// <summary>
        /// Tells subscribers which notification produced an ActivationChangedEventArgs.
        /// </summary>
        public enum ActivationChangeType
		{
			Activate		= 0,		// HCBT_ACTIVATE
			ActivateApp		= 1,		// WM_ACTIVATEAPP
			MDIActivate		= 2,		// WM_MDIACTIVATE
		}

		public delegate void ActivationChangedEventHandler( object sender, ActivationChangedEventArgs e );
		/// <summary>
		/// Combined subscriber list, changed only under the type lock in the event accessors.
		/// </summary>
		static private ActivationChangedEventHandler s_ActivationChanged = null;
		/// <summary>
		/// Created by the first subscription and reused afterwards.
		/// </summary>
		static private ActivationHook s_CBTHooker = null;

		/// <summary>
		/// Static, so a suspension affects the filter of every manager in the chain.
		/// </summary>
		static private bool m_InhibitAutoCloseUp		= false;
		
		static private bool					m_MonitoredApplicationExit	= false;
		static private HelperForm			m_dummyForm						= null;

		/// <summary>
		/// Static and overwritten by each DropDown call; it is true until the first call sets it.
		/// </summary>
		private static bool m_AutoCloseUp = true;

        #region ActivationHook

        private partial class ActivationHook
		{
			/// <summary>
			/// Keeping the callback delegate in a field keeps it from being collected while native
			/// code may still call it.
			/// </summary>
			private NativeMethods.HookCallback m_CBTHook = null;
			private bool m_ExitCBTThread = false;
			private IntPtr m_hCBTHook = IntPtr.Zero;

			internal ActivationHook()
			{
				// CBT hook proc
				m_CBTHook = new NativeMethods.HookCallback( this.CBTProc );
			}
		}
        #endregion //ActivationHook

		#region Nested type: HelperForm

		private class HelperForm : System.Windows.Forms.Form
		{
			internal HelperForm()
			{
				// Creating the handle up front lets BeginInvoke post to this form without ever
				// showing it.
				this.CreateHandle();
			}
		}
        #endregion //HelperForm
	}
}
