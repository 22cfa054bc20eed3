/*
 * Lets an editor ask its host for everything it needs: the value, data type, format, mask, limits,
 * lists, appearance and behaviour flags. Every virtual query follows one pattern. It calls
 * GetRealOwner, which uses the abstract GetEditor to find the editor's DefaultOwner. If that owner
 * exists and is a different object, the same query is forwarded to it with the same ownerContext.
 * Otherwise a fixed fallback answer is returned. Subclasses implement GetValue, GetEditor and
 * DesignMode, and override only the queries they want to answer themselves. The Raise methods let
 * code outside this class fire the KeyDown, KeyUp and KeyPress events declared here.
 */
#region Using

using System;
using System.Windows.Forms;
using System.Drawing;

using Infragistics.Win.UltraWinMaskedEdit;

#endregion // Using

namespace Infragistics.Win
{
	/// <summary>
	/// An owner interface for embeddable editors.
	/// </summary>
	public abstract class EmbeddableEditorOwnerBase
	{
		#region Constructor

		/// <summary>
		/// Initializes a new EmbeddableEditorOwnerBase instance.
		/// </summary>
		public EmbeddableEditorOwnerBase( )
		{
		}

		#endregion // Constructor

		#region GetValue

		/// <summary>
		/// Retrieves the value of the associated property.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>The value of the associated property.</returns>
		public abstract object GetValue( object ownerContext );

		#endregion // GetValue

		#region GetEditor

		/// <summary>
		/// Gets the EmbeddableEditorBase that is using the owner.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>The EmbeddableEditorBase that is using the owner.</returns>
		public abstract EmbeddableEditorBase GetEditor( object ownerContext );

		#endregion // GetEditor

		#region Properties

		#region DesignMode

		/// <summary>
		/// Returns a boolean value indicating whether the windows control is in design mode.
		/// </summary>
		public abstract bool DesignMode { get; }

		#endregion // DesignMode

		#endregion // Properties

		#region Methods

		#region EnterEditModeOnClick

		/// <summary>
		/// Gets whether an embeddable editor should automatically enter edit mode when clicked by the user.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>A value indicating whether to enter edit mode when clicked by the user.
		/// </returns>
		public virtual bool EnterEditModeOnClick( object ownerContext )
		{
			// Unlike the other queries, this one never consults the default owner. It answers true
			// unless a subclass overrides it.
			return true;
		}

		#endregion // EnterEditModeOnClick

		#region GetControl

		/// <summary>
		/// Retrieves the associated Windows control.
		/// </summary>
		/// <returns>The associated windows control.</returns>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual Control GetControl( object ownerContext )
		{
			// This is the forwarding pattern used throughout the class. The same ownerContext is
			// passed on unchanged, so the default owner must accept whatever context object this
			// owner's editor was given.
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetControl( ownerContext );

			// When there is no other owner to ask, the editor gets no control.
			return null;			
		}

		#endregion // GetControl

		#region GetDataType

		/// <summary>
		/// Returns the data type of the associated property.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>The data type of the associated property.</returns>
		public virtual Type GetDataType( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetDataType( ownerContext );

			// When no other owner answers, the value is treated as text.
			return typeof( string );
		}

		#endregion // GetDataType

		#region GetFormatInfo

		/// <summary>
		/// Retrieves the format information that should be applied to the value of the associated property.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <param name="format">The format to be applied to the value of the associated property.</param>
		/// <param name="provider">The format provider associated with the format to be applied.</param>
		public virtual void GetFormatInfo( object ownerContext, out string format, out IFormatProvider provider )
		{
			// Both out parameters must be assigned on every path, so the fallback branch sets them
			// explicitly.
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				owner.GetFormatInfo( ownerContext, out format, out provider );
			else
			{
				// A null format and null provider mean no formatting is requested.
				format = null;
				provider = null;
			}
		}

		#endregion // GetFormatInfo

		#region IsEnabled

		/// <summary>
		/// Returns a boolean value indicating whether associated property can be edited.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>Boolean value indicating whether the associated property can be edited.</returns>
		public virtual bool IsEnabled( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// The order of the tests makes the fallback true. With no other owner the property
			// counts as editable; otherwise the default owner decides.
			return null == owner || owner.IsEnabled( ownerContext );
		}

		#endregion // IsEnabled

		#region IsNullable

		/// <summary>
		/// Returns a boolean value indicating whether the associated property can be set to null.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>Boolean value indicating whether the associated property can be set to null.
		/// </returns>
		public virtual bool IsNullable( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// As with IsEnabled, the property is treated as nullable when no other owner exists.
			return null == owner || owner.IsNullable( ownerContext );
		}

		#endregion // IsNullable

		#region ResolveAppearance

		/// <summary>
		/// Resolve the appearance of the embeddable editor element.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <param name="appearance">The editor element appearance data.</param>
		/// <param name="requestedProps">The appearance properties being requested.</param>
		/// <returns>A boolean value indication whether the appearance was resolved.</returns>
		public bool ResolveAppearance( object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// All ResolveAppearance overloads end in the six-argument virtual form. This one uses
			// area Default, no hot tracking and no custom area. Subclasses only need to override
			// the six-argument form for every overload to pick up their behaviour.
			return this.ResolveAppearance( ownerContext, ref appearance, ref requestedProps, EmbeddableEditorArea.Default, false, null );
		}

		/// <summary>
		/// Resolve the appearance of the embeddable editor element.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <param name="appearance">The editor element appearance data.</param>
		/// <param name="requestedProps">The appearance properties being requested.</param>
		/// <param name="hotTracking">Boolean value indicating if hot tracking is enabled (true) or not.</param>
		/// <returns>A boolean value indication whether the appearance was resolved.</returns>
		public bool ResolveAppearance( object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool hotTracking )
		{
			// Same as the three-argument form, except that the caller's hot-tracking flag is
			// passed through.
			return this.ResolveAppearance( ownerContext, ref appearance, ref requestedProps, EmbeddableEditorArea.Default, hotTracking, null );
		}

		/// <summary>
		/// Resolve the appearance of the embeddable editor element.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <param name="appearance">The editor element appearance data.</param>
		/// <param name="requestedProps">The appearance properties being requested.</param>
		/// <param name="area">The area in the element for which to resolve the appearance.</param>
		/// <param name="hotTracking">Boolean value indicating if hot tracking is enabled (true) or not.</param>
		/// <returns>A boolean value indication whether the appearance was resolved.</returns>
		public bool ResolveAppearance( object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking )
		{
			// Passes the requested area and hot-tracking flag, with no custom area.
			return this.ResolveAppearance( ownerContext, ref appearance, ref requestedProps, area, hotTracking, null );
		}

		/// <summary>
		/// Resolve the appearance of the embeddable editor element.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <param name="appearance">The editor element appearance data.</param>
		/// <param name="requestedProps">The appearance properties being requested.</param>
		/// <param name="area">The area in the element for which to resolve the appearance.</param>
		/// <returns>A boolean value indication whether the appearance was resolved.</returns>
		public bool ResolveAppearance( object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area )
		{
			// Passes the requested area, with hot tracking off and no custom area.
			return this.ResolveAppearance( ownerContext, ref appearance, ref requestedProps, area, false, null );
		}

		/// <summary>
		/// Resolve the appearance of the embeddable editor element.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <param name="appearance">The editor element appearance data.</param>
		/// <param name="requestedProps">The appearance properties being requested.</param>
		/// <param name="area">The area in the element for which to resolve the appearance.</param>
		/// <param name="hotTracking">Boolean value indicating if hot tracking is enabled (true) or not.</param>
		/// <param name="customArea">A custom area identifier for which to resolve the appearance.</param>
		/// <returns>A boolean value indication whether the appearance was resolved.</returns>
		public virtual bool ResolveAppearance( object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// The appearance data and the flags are passed by ref, so whatever the default owner
			// resolves is written straight into the caller's structures. The result is false when
			// no other owner exists and the appearance is left untouched.
			return null != owner && owner.ResolveAppearance( ownerContext, ref appearance, ref requestedProps, area, hotTracking, customArea );
		}

		#endregion // ResolveAppearance

		#region ShouldDrawFocus

		/// <summary>
		/// Determines whether focus should be drawn on the embeddable element.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns><c>true</c> to draw focus for the element, <c>false</c> to skip drawing focus.</returns>
		public virtual bool ShouldDrawFocus( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// Focus is not drawn unless another owner says it should be.
			return null != owner && owner.ShouldDrawFocus( ownerContext );
		}

		#endregion // ShouldDrawFocus

		#region GetCharacterCasing

		/// <summary>
		/// Determines how text is displayed within the control based on the letter casing.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns><see cref="CharacterCasing.Lower"/> will allow all characters to be entered however they will be returned as lower case; <see cref="CharacterCasing.Normal"/> doesn't modify the case of the input; <see cref="CharacterCasing.Upper"/> will allow all characters to be entered however they will be returned as upper case.</returns>
		public virtual CharacterCasing GetCharacterCasing( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetCharacterCasing( ownerContext );
			
			// With no other owner, typed text keeps its case.
			return CharacterCasing.Normal;
		}

		#endregion // GetCharacterCasing

		#region GetMaskInfo

		/// <summary>
		/// Returns masking information.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <param name="mask">Specifies the mask validation rules.</param>
		/// <param name="dataMode">Determines how the input value transformed when its converted for use with the data value.</param>
		/// <param name="displayMode">Determines how the input value transformed when its converted for display within the control.</param>
		/// <param name="clipMode">Determines how the input value transformed when its converted for use with the clipboard.</param>
		/// <returns>True if returning info otherwise false.</returns>
		public virtual bool GetMaskInfo( object ownerContext, out string mask, out MaskMode dataMode, out MaskMode displayMode, out MaskMode clipMode )
		{
			// The mask and all three modes are out parameters, so the fallback branch below must
			// assign each one before returning.
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetMaskInfo( ownerContext, out mask, out dataMode, out displayMode, out clipMode );

			// A null mask with Raw modes and a false result tells the caller there is no mask.
			// Callers should check the return value before using the outputs.
			mask = null;
			dataMode = MaskMode.Raw;
			displayMode = MaskMode.Raw;
			clipMode = MaskMode.Raw;

			return false;
		}

		#endregion // GetMaskInfo

		#region GetMaxLength

		/// <summary>
		/// Returns the maximum length of text allowed within the control
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <param name="maxLength">When the method called to return the length the value will be set to the max length</param>
		public virtual bool GetMaxLength( object ownerContext, out int maxLength )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetMaxLength( ownerContext, out maxLength );
			// A result of false means no limit is set. The zero in maxLength is only there because
			// an out parameter must be assigned, and it is not a real length.
			maxLength = 0;
			return false;
		}

		#endregion // GetMaxLength

		#region GetMaxValue

		/// <summary>
		/// Returns a value that represents the maximum value.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>An object representing the maximum value otherwise null</returns>
		public virtual object GetMaxValue( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetMaxValue( ownerContext );

			// Null means no upper bound is supplied.
			return null;
		}

		#endregion // GetMaxValue

		#region GetMinValue

		/// <summary>
		/// Returns a value that represents the minimum value.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual object GetMinValue( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetMinValue( ownerContext );

			// Null means no lower bound is supplied.
			return null;
		}

		#endregion // GetMinValue

		#region GetNullText

		/// <summary>
		/// Returns the text that should be display when the value is null
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetNullText( object ownerContext, out string nullText )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );

			if ( null != owner )
				return owner.GetNullText( ownerContext, out nullText );

			// The out value is the empty string, and false tells the caller that no null text was
			// configured.
			nullText = String.Empty;
			return false;
		}

		#endregion // GetNullText

		#region GetPadChar

		/// <summary>
		/// Returns the padding character.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetPadChar( object ownerContext, out char padChar )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetPadChar( ownerContext, out padChar );

			// The character with code zero is assigned only because the out parameter requires a
			// value. The false result is what marks it as unset.
			padChar = '\x0';
			return false;
		}

		#endregion // GetPadChar

		#region GetPromptChar

		/// <summary>
		/// Returns the prompt character.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetPromptChar( object ownerContext, out char promptChar )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetPromptChar( ownerContext, out promptChar );

			// Same convention as GetPadChar: code zero with false means no prompt character is
			// given.
			promptChar = '\x0';
			return false;
		}

		#endregion // GetPromptChar

		#region GetPasswordChar

		/// <summary>
		/// Returns the password character
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetPasswordChar( object ownerContext, out char passwordChar )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetPasswordChar( ownerContext, out passwordChar );

			// Same convention: code zero with false means no password character is given.
			passwordChar = '\x0';
			return false;
		}

		#endregion // GetPasswordChar

		#region GetValueList

		/// <summary>
		/// Returns the value list associated with the embeddable editor.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>An <see cref="IValueList"/> that represents the value list to associate 
		/// with the embeddable editor.</returns>
		public virtual IValueList GetValueList( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetValueList( ownerContext );

			// Null means the editor has no value list.
			return null;
		}

		#endregion // GetValueList

		#region IsKeyMapped
		/// <summary>
		/// Returns a boolean indicating whether the key is a mapped key
		/// </summary>
		public virtual bool IsKeyMapped( Keys keyData, EmbeddableUIElementBase element )
		{
			// Not forwarded to the default owner. In this class no key is ever reported as mapped.
			return false;
		}

		#endregion // IsKeyMapped

		#region IsMultiLine

		/// <summary>
		/// Returns a boolean indicating if the control is a multi-line edit
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>True if the control is a multi-line edit otherwise false.</returns>
		public virtual bool IsMultiLine( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// Single-line unless another owner says otherwise.
			return null != owner && owner.IsMultiLine( ownerContext );
		}

		#endregion // IsMultiLine

		#region IsVertical
		/// <summary>
		/// Returns a boolean indicating if the control is a vertical edit
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>True if the control is a vertical edit otherwise false.</returns>
		public virtual bool IsVertical( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// Horizontal unless another owner says otherwise.
			return null != owner && owner.IsVertical( ownerContext );
		}

		#endregion // IsVertical

		#region IsReadOnly

		/// <summary>
		/// Returns a boolean indicating if the text must be read only.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool IsReadOnly( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// Not read-only unless another owner says otherwise.
			return null != owner && owner.IsReadOnly( ownerContext );
		}

		#endregion // IsReadOnly

		#region MustSelectFromList

		/// <summary>
		/// Returns a boolean indicating if the value must be selected from a value list
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>True if the value must be selected from a value list otherwise false.</returns>
		public virtual bool MustSelectFromList( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// Free entry is allowed unless another owner requires choosing from the list.
			return null != owner && owner.MustSelectFromList( ownerContext );
		}

		#endregion // MustSelectFromList

		#region MustDisplayFromList

		/// <summary>
		/// Determines whether the editor control should use the items from the ValueList associated with a given property for display purposes
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>True if the value must be selected from a value list otherwise false.</returns>
		public virtual bool MustDisplayFromList( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.MustDisplayFromList( ownerContext );

			// With no other owner, the answer follows MustSelectFromList through a virtual call.
			// For example, a subclass that overrides MustSelectFromList to return true, but does
			// not override this method, also gets true here.
			return this.MustSelectFromList( ownerContext );
		}

		#endregion // MustDisplayFromList

		#region EnsureValueIsInList

		/// <summary>
		/// Returns a boolean indicating if the control must verify the the text value resides in a list
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>True if the value must resided within a list otherwise false.</returns>
		public virtual bool EnsureValueIsInList( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// List membership is not checked unless another owner asks for it.
			return null != owner && owner.EnsureValueIsInList( ownerContext );
		}

		#endregion // EnsureValueIsInList

		#region WrapText

		/// <summary>
		/// Determines whether the text wraps.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		/// <returns>True if the text should wrap otherwise false.</returns>
		public virtual bool WrapText( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.WrapText( ownerContext );

			// With no other owner, wrapping follows the virtual IsMultiLine. A subclass that
			// reports multi-line text therefore also wraps by default.
			return this.IsMultiLine( ownerContext );
		}

		#endregion // WrapText

		#region GetDropDownListOffset

		/// <summary>
		/// Returns the offset for the drop down list
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual Size GetDropDownListOffset( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetDropDownListOffset( ownerContext );

			// Size.Empty means the drop-down list is not shifted.
			return Size.Empty;
		}

		#endregion // GetDropDownListOffset

		#region GetDropDownListAdditionalWidth

		/// <summary>
		/// Specifies the amount of additional width applied when displaying a dropdown list.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual int GetDropDownListAdditionalWidth( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetDropDownListAdditionalWidth( ownerContext );

			// Zero extra pixels are added to the drop-down width.
			return 0;
		}

		#endregion // GetDropDownListAdditionalWidth

		#region GetImageList

		/// <summary>
		/// Returns the ImageList associated with the control
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual ImageList GetImageList( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetImageList( ownerContext );

			// Null means no image list is available to the editor.
			return null;
		}

		#endregion // GetImageList

		#region GetValueListsCollection

		/// <summary>
		/// Returns the ValueListsCollection associated with the control
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual ValueListsCollection GetValueListsCollection( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetValueListsCollection( ownerContext );

			// Null means no collection of value lists is available.
			return null;
		}

		#endregion // GetValueListsCollection

		#region GetSizeOfImages

		/// <summary>
		/// Retieves the size of the images associated with a value list.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetSizeOfImages( object ownerContext, out Size sizeOfImages )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetSizeOfImages( ownerContext, out sizeOfImages );

			// Empty size with false means no image size is specified.
			sizeOfImages = Size.Empty;
			return false;
		}

		#endregion // GetSizeOfImages
						

		#region GetBorderStyle

		/// <summary>
		/// Retrieves the border style
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetBorderStyle( object ownerContext, out UIElementBorderStyle borderStyle )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetBorderStyle( ownerContext, out borderStyle );

			// Default style with false means the owner has no border style of its own.
			borderStyle = UIElementBorderStyle.Default;
			return false;
		}

		#endregion // GetBorderStyle

		#region GetButtonStyle

		/// <summary>
		/// Retieves the button style
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetButtonStyle( object ownerContext, out UIElementButtonStyle buttonStyle )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetButtonStyle( ownerContext, out buttonStyle );

			// Default style with false means the owner has no button style of its own.
			buttonStyle = UIElementButtonStyle.Default;
			return false;
		}

		#endregion // GetButtonStyle

		#region GetDisplayStyle

		/// <summary>
		/// Retrieves the desired embeddable editor control's style of display for a given property.
		/// </summary>
		public virtual EmbeddableElementDisplayStyle GetDisplayStyle( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if( owner != null )
				return owner.GetDisplayStyle( ownerContext );

			// Standard display style is used when no other owner answers.
			return EmbeddableElementDisplayStyle.Standard;
		}

		#endregion // GetDisplayStyle

		#region IsHotTrackingEnabled
		/// <summary>
		/// Returns a boolean indicating if the embeddable editor control is capable of hot tracking a border
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool IsHotTrackingEnabled( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// Hot tracking is allowed when no other owner exists, the same true fallback as
			// IsEnabled.
			return null == owner || owner.IsHotTrackingEnabled( ownerContext );
		}

		#endregion // IsHotTrackingEnabled

		#region DrawAsActive

		/// <summary>
		/// Returns a boolean indicating if the embeddable editor control should be drawn as if is has the input focus.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual DefaultableBoolean DrawAsActive( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.DrawAsActive( ownerContext );

			// Returns the third, unset state rather than true or false when no other owner
			// answers.
			return DefaultableBoolean.Default;
		}

		#endregion // DrawAsActive

		#region GetAutoEdit

		/// <summary>
		/// Returns a boolean indicating if the embeddable editor control should enter edit mode automatically
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetAutoEdit( object ownerContext )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			// Edit mode is not entered automatically unless another owner asks for it.
			return null != owner && owner.GetAutoEdit( ownerContext );
		}

		#endregion // GetAutoEdit

		#region GetPadding

		/// <summary>
		/// Retrieves the padding to apply within the embeddable editor
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetPadding( object ownerContext, out Size padding )
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetPadding( ownerContext, out padding );

			// Empty padding with false means no padding is requested.
			padding = Size.Empty;
			return false;
		}

		#endregion // GetPadding

		#region OnEnterEditor

		/// <summary>
		/// Called before an editor enters edit mode
		/// </summary>
		public virtual void OnEnterEditor( EmbeddableEditorBase editor ) 
		{
		}

		#endregion // OnEnterEditor

		#region OnLeaveEditor

		/// <summary>
		/// Called after an editor leaves edit mode.
		/// </summary>
		public virtual void OnLeaveEditor( EmbeddableEditorBase editor ) 
		{
		}

		#endregion // OnLeaveEditor


		#region RaiseKeyDown

		/// <summary>
		/// Raises the KeyDown event.
		/// </summary>
		public void RaiseKeyDown( KeyEventArgs e ) 
		{
			// Handlers run only if at least one is attached. Each receives this owner as the
			// sender.
			if ( null != this.KeyDown ) 
				this.KeyDown( this, e );
		}
		#endregion // RaiseKeyDown


		#region RaiseKeyUp

		/// <summary>
		/// Raises the KeyUp event.
		/// </summary>
		public void RaiseKeyUp( KeyEventArgs e ) 
		{
			// Same as RaiseKeyDown, but for the KeyUp event.
			if ( null != this.KeyUp ) 
				this.KeyUp( this, e );
		}

		#endregion // RaiseKeyUp

		#region RaiseKeyPress

		/// <summary>
		/// Raises the KeyPress event
		/// </summary>
		public void RaiseKeyPress( KeyPressEventArgs e ) 
		{
			// Same as RaiseKeyDown, but for the KeyPress event.
			if ( null != this.KeyPress ) 
				this.KeyPress( this, e );
		}

		#endregion // RaiseKeyPress


		#region GetImageTransparentColor

		/// <summary>
		/// Retrieves the transparent color to be applied to images 
		/// obtained from the embeddable editors image list. Returns 
		/// a Transparent color by default.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual Color GetImageTransparentColor( object ownerContext ) 
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetImageTransparentColor( ownerContext );

			// Transparent is the fallback, as the summary states, when no other owner supplies a
			// color.
			return Color.Transparent;
		}


		#endregion // GetImageTransparentColor

		#region GetContextMenu

		/// <summary>
		/// Retrieves a context menu for use in an embeddable editor.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual ContextMenu GetContextMenu( object ownerContext ) 
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetContextMenu( ownerContext );

			// Null means the editor shows no context menu.
			return null;
		}

		#endregion // GetContextMenu


		#region GetAutoSizeEditInfo

		/// <summary>
		/// Returns a boolean indicating if the embeddable editor should display its edit area
		/// whenever any changes are made to the input focus.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetAutoSizeEditInfo( object ownerContext, out bool autoSizeEdit, out Size startSize, out Size maxSize ) 
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetAutoSizeEditInfo( ownerContext, out autoSizeEdit, out startSize, out maxSize );

			// All three outputs are cleared and false is returned: no auto-sizing, and both sizes
			// empty.
			autoSizeEdit = false;
			startSize = Size.Empty;
			maxSize = Size.Empty;
			return false;
		}

		#endregion // GetAutoSizeEditInfo


		#region GetExtendedInfo

		/// <summary>
		/// Retrieves an extended information object for the current editor context.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool GetExtendedInfo( object ownerContext, ref object info ) 
		{
			// A subclass may override this method to answer directly. By default it only
			// forwards to another owner, or else clears info and returns false.
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetExtendedInfo( ownerContext, ref info );

			info = null;
			return false;
		}

		#endregion // GetExtendedInfo


		#region UseDefaultCursor

		/// <summary>
		/// Returns a boolean value determining whether the default behavior should be applied for changing the cursor.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual bool UseDefaultEditorCursor( object ownerContext ) 
		{
			// The default editor cursor is used when no other owner answers.
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			return null == owner || owner.UseDefaultEditorCursor( ownerContext );
		}

		#endregion // UseDefaultCursor


		#region GetTextBoxScrollBars

		/// <summary>
		/// Returns the scrollbars to be used in the embeddable text box.
		/// </summary>
		/// <param name="ownerContext">The owner context that provides.</param>
		public virtual ScrollBars GetTextBoxScrollBars( object ownerContext ) 
		{
			EmbeddableEditorOwnerBase owner = this.GetRealOwner( ownerContext );
			if ( null != owner )
				return owner.GetTextBoxScrollBars( ownerContext );

			// The embedded text box gets no scroll bars by default.
			return ScrollBars.None;
		}

		#endregion // GetTextBoxScrollBars

		#endregion // Methods

		#region Events

		/// <summary>
		/// The KeyDown event
		/// </summary>
		public event KeyEventHandler KeyDown;

		/// <summary>
		/// The KeyPress event
		/// </summary>
		public event KeyPressEventHandler KeyPress;

		/// <summary>
		/// The KeyUp event
		/// </summary>
		public event KeyEventHandler KeyUp;

		#endregion // Events

		#region Private Methods

		// used by all owner methods to take the owner data and delegate to 
		// a potentially different owner as specified by the associated
		// editor
		private EmbeddableEditorOwnerBase GetRealOwner(object data)
		{
			// The abstract GetEditor is called on every query, so each forwarded query costs one
			// GetEditor call. If GetEditor returns null, nothing is forwarded.
			EmbeddableEditorBase editor = this.GetEditor(data);
			// The test against this ends the forwarding. When the default owner handles a
			// forwarded call, its own GetRealOwner finds that it is the DefaultOwner and returns
			// null. The default owner then answers with its overrides or the fallbacks in this
			// class, instead of forwarding again.
			if (editor != null && editor.DefaultOwner != null && editor.DefaultOwner != this)
				return editor.DefaultOwner;

			return null;
		}

		#endregion // Private Methods
	}
}
