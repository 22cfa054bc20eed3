/*
 * Event argument types for an embedded editor element. EmbeddableClickEventArgs carries the
 * element and whether the click came from one of its buttons. EmbeddableMouseEventArgs adds the
 * original Windows Forms mouse arguments. EmbeddableMouseDownEventArgs adds an EatMessage flag
 * that handlers can change. BeforeExitEditModeEventArgs inherits Cancel and reports whether
 * changes are being applied. Every value except EatMessage and Cancel is fixed by the constructor.
 */
#region Using

using System;

#endregion // Using

namespace Infragistics.Win
{
	#region class EmbeddableClickEventArgs

	/// <summary>
	/// Event args for click events raised by an embeddable element.
	/// </summary>
	public class EmbeddableClickEventArgs : System.EventArgs
	{
		/// <summary>
		/// Set once in the constructor and exposed read-only through EmbeddableElement.
		/// </summary>
		private EmbeddableUIElementBase	embeddableElement = null;
		/// <summary>
		/// True when the event started on a button inside the element rather than on the element
		/// body.
		/// </summary>
		private bool					isButton = false;

		/// <summary>
		/// Initializes a new EmbeddableClickEventArgs instance.
		/// </summary>
		/// <param name="embeddableElement">The embeddable element that received the event.</param>
		/// <param name="isButton">Indicates whether the arguments were generated because the event originated from a button within the embeddable element.</param>
		public EmbeddableClickEventArgs( EmbeddableUIElementBase embeddableElement, bool isButton)
		{
			// The element is stored as given; a null argument is not rejected.
			this.embeddableElement = embeddableElement;
			this.isButton = isButton;
		}

		/// <summary>
		/// The embeddable element
		/// </summary>
		public EmbeddableUIElementBase EmbeddableElement
		{
			get { return this.embeddableElement; }
		}

		/// <summary>
		/// Indicates whether the arguments were generated because the event originated from a button within the embeddable element.
		/// </summary>
		public bool IsButton
		{
			get { return this.isButton; }
		}
	}

	#endregion // class EmbeddableClickEventArgs

	#region class EmbeddableMouseEventArgs

	/// <summary>
	/// Event args for mouse events raised by an embeddable element.
	/// </summary>
	public class EmbeddableMouseEventArgs : EmbeddableClickEventArgs
	{
		/// <summary>
		/// Holds the Windows Forms mouse arguments so handlers can read the button, position and
		/// click count.
		/// </summary>
		private System.Windows.Forms.MouseEventArgs mouseArgs = null;


		/// <summary>
		/// Initializes a new EmbeddableMouseEventArgs instance.
		/// </summary>
		/// <param name="embeddableElement">The embeddable element that received the event.</param>
		/// <param name="isButton">Indicates whether the arguments were generated because the event originated from a button within the embeddable element.</param>
		/// <param name="mouseArgs">The MouseEventArgs that provide details about the event.</param>
		public EmbeddableMouseEventArgs( EmbeddableUIElementBase embeddableElement, 
										 bool isButton,
										 System.Windows.Forms.MouseEventArgs mouseArgs ) : base( embeddableElement, isButton)
		{
			this.mouseArgs = mouseArgs;
		}

		/// <summary>
		/// The MouseEventArgs that provide details about the event.
		/// </summary>
		public System.Windows.Forms.MouseEventArgs MouseArgs
		{
			get { return this.mouseArgs; }
		}
	}

	#endregion // EmbeddableMouseEventArgs

	#region class EmbeddableMouseDownEventArgs

	/// <summary>
	/// Event args for the events that involve the mouse down such as MouseDown, MouseUp and ElementClick events. 
	/// </summary>
	public class EmbeddableMouseDownEventArgs : EmbeddableMouseEventArgs
	{

		#region Private Members

		/// <summary>
		/// Starts with the constructor's value and can be changed by any handler. Whoever raised
		/// the event reads it afterwards.
		/// </summary>
		private bool eatMessage;

		#endregion Private Members

		#region Constructor

		/// <summary>
		/// Initializes a new <see cref="EmbeddableMouseDownEventArgs"/> instance.
		/// </summary>
		/// <param name="embeddableElement">The embeddable element that received the event.</param>
		/// <param name="isButton">
		/// Indicates whether the <paramref name="mouseArgs"/> were generated because the event originated from a button within the embeddable element.
		/// </param>
		/// <param name="mouseArgs">The mouse args to wrap.</param>
		/// <param name="eatMessage">Indicates whether to eat the message and not let its handling through to the base elements.</param>
		public EmbeddableMouseDownEventArgs( EmbeddableUIElementBase embeddableElement, 
			bool isButton, 
			System.Windows.Forms.MouseEventArgs mouseArgs,
			bool eatMessage )
			: base( embeddableElement, isButton, mouseArgs )
		{
			// The base constructors store the element, the button flag and the mouse arguments.
			// Only the extra flag is kept here.
			this.eatMessage = eatMessage;
		}


		#endregion Constructor

		#region Public Properties

		#region EatMessage

		/// <summary>
		/// Indicates whether to eat the message and not let its handling through to the base elements.
		/// </summary>
		public bool EatMessage
		{
			get
			{
				return this.eatMessage;
			}

			set
			{
				// Any handler can flip this. With several handlers attached, the value left by the
				// last handler to run is what remains.
				this.eatMessage = value;
			}
		}

		#endregion EatMessage

		#endregion Public Properties

	}

	#endregion // class EmbeddableMouseDownEventArgs

	#region class BeforeExitEditModeEventArgs

	/// <summary>
	/// Event args for the event raised before an editor exits edit mode.
	/// </summary>
	public class BeforeExitEditModeEventArgs : System.ComponentModel.CancelEventArgs
	{
		/// <summary>
		/// Fixed at construction, so handlers can only read it. To stop leaving edit mode they set
		/// the inherited Cancel instead.
		/// </summary>
		private bool applyChanges;

		/// <summary>
		/// ctor
		/// </summary>
		/// <param name="applyChanges">Whether changes are being applied.</param>
		public BeforeExitEditModeEventArgs(bool applyChanges)
		{
			// The base CancelEventArgs constructor runs first, so Cancel starts out false.
			this.applyChanges = applyChanges;
		}

		/// <summary>
		/// Whether change are being applied.
		/// </summary>
		public bool ApplyChanges
		{
			get { return this.applyChanges; }
		}
	}

	#endregion // class BeforeExitEditModeEventArgs
}
