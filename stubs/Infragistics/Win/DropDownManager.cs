// The part of the 010 drop-down manager that the fragment lacks: its constructor and the
// activation hook. Window activation is watched from the application's idle loop (there is no
// system hook here) and reported through the hook's callback.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
	public sealed partial class DropDownManager
	{
		private DropDownManager( Control owner, Control dropDownControl, Control editControl, EventHandler closeUpHandler,
			DropDownManager masterDropDownManager, Rectangle exclusionArea, Size dropDownSize, Point location, bool alignRight,
			bool ignoreClicksInExclusionArea, DropDownPosition dropDownPosition, bool eatMouseMessageOnAutoCloseup )
		{
			this.m_Owner = owner;
			this.m_EditControl = dropDownControl;
			this.m_DropDownControl = editControl;
			this.m_dToClose = closeUpHandler;
			if ( closeUpHandler != null )
				this.CloseUp += closeUpHandler;
			this.m_MasterDropDownManager = masterDropDownManager;
			this.m_ExclusionScreenRect = exclusionArea;
			this.m_OriginalRequestedScreenRect = new Rectangle( location, dropDownSize );
			this.m_AlignRight = alignRight;
			this.m_IgnoreClicksInExclusionRect = ignoreClicksInExclusionArea;
			this.m_DropDownPosition = dropDownPosition;
			this.m_EatMouseMessageOnAutoCloseup = eatMouseMessageOnAutoCloseup;
		}

		private partial class ActivationHook
		{
			private const int HCBT_ACTIVATE = 5;
			private IntPtr lastActive = IntPtr.Zero;
			private bool started;

			internal void Start()
			{
				if ( this.started )
					return;
				this.started = true;
				this.m_ExitCBTThread = false;
				Form active = Form.ActiveForm;
				this.lastActive = active != null ? active.Handle : IntPtr.Zero;
				Application.Idle += new EventHandler( this.OnIdle );
			}

			internal void Stop()
			{
				if ( !this.started )
					return;
				this.started = false;
				this.m_ExitCBTThread = true;
				Application.Idle -= new EventHandler( this.OnIdle );
			}

			/// <summary>
			/// Activation is found by checking Form.ActiveForm at each Application.Idle, so only
			/// this application's forms count and a change undone before the next idle is missed,
			/// unlike the suite's Windows CBT hook, which reports each activation.
			/// </summary>
			private void OnIdle( object sender, EventArgs e )
			{
				Form active = Form.ActiveForm;
				IntPtr handle = active != null && active.IsHandleCreated ? active.Handle : IntPtr.Zero;
				if ( handle == this.lastActive || this.m_ExitCBTThread )
					return;
				IntPtr previous = this.lastActive;
				this.lastActive = handle;
				this.m_CBTHook( HCBT_ACTIVATE, handle, previous );
			}

			// Reports an activation: wParam is the window activated, lParam the one deactivated.
			private int CBTProc( int nCode, IntPtr wParam, IntPtr lParam )
			{
				if ( nCode == HCBT_ACTIVATE )
					DropDownManager.RaiseActivationChanged( new ActivationChangedEventArgs( nCode, ActivationChangeType.Activate, wParam, lParam ) );
				return 0;
			}
		}
	}
}
