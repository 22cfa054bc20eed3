/*
 * Enables and disables the dock manager's events, one at a time or as groups, and tracks which of
 * them are in progress, on top of EventManagerBase. The constructor sizes the base to the number
 * of DockManagerEventIds values, and every per-event method passes the enum value cast to int as
 * that event's index. The before and after groups are fixed lists of those indexes, held in static
 * arrays that all instances share, while AllEvents maps to the base's single AllEventsEnabled
 * switch. BeginEventProgress and EndEventProgress adjust the base's in-progress state that
 * InProgress reports.
 */
using System;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Used to enable/disable dock manager events.
	/// </summary>
	public class DockEventManager : EventManagerBase
	{
		#region Private Variables

		/// <summary>
		/// Set once by the constructor and never null afterwards, since a null manager throws
		/// there.
		/// </summary>
		private UltraDockManager manager;

		/// <summary>
		/// Static and built lazily by the matching property, so one copy of each index list serves
		/// every DockEventManager.
		/// </summary>
		private static int[] beforeEventIndexs = null;
		private static int[] afterEventIndexs = null;

		#endregion // Private Variables

		#region Constructor

		/// <summary>
		/// Initializes a new event manager.
		/// </summary>
		/// <param name="manager">The dock manager whose events are managed.</param>
		public DockEventManager(UltraDockManager manager) : base( Enum.GetValues( typeof( DockManagerEventIds ) ).Length )
		{
			// Rejects a missing manager before the field is set, so DockManager never returns
			// null.
			if ( manager == null )
			{
				throw new ArgumentNullException( ResourceStrings.GetString( "LE_V2_Exception_29" ) );
			}

			this.manager = manager;
        }
		#endregion // Contructor

		#region Properties

			#region Public Properties

		/// <summary>
		/// Returns the dock manager that the EventManager instance
		/// is associated with.
		/// </summary>
		public UltraDockManager DockManager
		{
			get { return manager; }
		}

			#endregion Public Properties

			#region Protected Properties

		/// <summary>
		/// Returns an array of indexes that are assigned to the after events.
		/// </summary>
		protected int[] AfterEventIndexes
		{
			get
			{
				// Built on first access and reused from then on.
				if (afterEventIndexs == null)
				{
					// Each number is an event index in the base table; an after event added to
					// DockManagerEventIds has to have its value listed here to be covered by the
					// AfterEvents group.
					afterEventIndexs = new int[] { 2, 3, 4, 14, 16 };
				}

				return afterEventIndexs;
			}
		}

		/// <summary>
		/// Returns an array of indexes that are assigned to the before events.
		/// </summary>
		protected int[] BeforeEventIndexes
		{
			get
			{
				if (beforeEventIndexs == null)
				{
					// Same rule as the after list: a before event is covered by the BeforeEvents
					// group only if its value appears here.
					beforeEventIndexs = new int[] { 5, 6, 7, 12, 13, 15 };
				}

				return beforeEventIndexs;
			}
		}

		#endregion Protected Properties

		#endregion Properties

		#region Methods

			#region Public Methods

				#region InProgress

		/// <summary>
		/// Returns true if the specified event is in progress.
		/// </summary>
		/// <param name="eventid">The event id</param>
		/// <returns>True if the event is in progress.</returns>
		public bool InProgress( DockManagerEventIds eventid )
		{
			return base.InProgress( (int)eventid );
		}

				#endregion InProgress

				#region IsEnabled

		/// <summary>
		/// Determines whether the event specified is enabled.
		/// </summary>
		/// <param name="eventid">The event id</param>
		/// <returns>True if the event is enabled.</returns>
		public bool IsEnabled( DockManagerEventIds eventid )
		{
			return base.IsEnabled( (int)eventid );
		}

				#endregion IsEnabled

				#region SetEnabled

		/// <summary>
		/// Enables/disables an individual event.
		/// </summary>
		/// <param name="eventid">The event to enable/disable.</param>
		/// <param name="enabled">Set to true to enable the event, false to disable the event.</param>
		public void SetEnabled( DockManagerEventIds eventid, bool enabled )
		{
			base.SetEnabled( (int)eventid, enabled );
		}

				#endregion SetEnabled

				#region IsEnabled

		/// <summary>
		/// Determines whether the event group specified is enabled.
		/// </summary>
		/// <param name="group">A constant describing the event group.</param>
		/// <returns>True if all events of the specified group are enabled or
		/// false if all events of the specified group are disabled or if at least
		/// one event of the specified group is disabled.</returns>
		public bool IsEnabled( DockManagerEventGroups group )
		{
			// AllEvents asks the base's single switch, while the other two groups ask the base
			// about their fixed index lists.
			switch( group )
			{
				case DockManagerEventGroups.AllEvents:
					return base.AllEventsEnabled;
				case DockManagerEventGroups.BeforeEvents:
					return base.IsEnabled( this.BeforeEventIndexes );
				case DockManagerEventGroups.AfterEvents:
					return base.IsEnabled( this.AfterEventIndexes );
			}

			// A group value not handled above is reported as disabled.
			return false;
		}

				#endregion IsEnabled

				#region SetEnabled

		/// <summary>
		/// Enables/disables the specified event group.
		/// </summary>
		/// <param name="group">A constant describing the event group to enable/disable.</param>
		/// <param name="enabled">Set to true to enable the event group, false to disable the event group.</param>
		public void SetEnabled( DockManagerEventGroups group, bool enabled )
		{
			// A group value not handled above leaves every event unchanged.
			switch( group )
			{
				case DockManagerEventGroups.AllEvents:
					base.AllEventsEnabled = enabled;
					break;
				case DockManagerEventGroups.BeforeEvents:
					base.SetEnabled( this.BeforeEventIndexes, enabled );
					break;
				case DockManagerEventGroups.AfterEvents:
					base.SetEnabled( this.AfterEventIndexes, enabled );
					break;
			}
		}

				#endregion SetEnabled

			#endregion Public Methods

			#region Internal Methods

		internal void BeginEventProgress( DockManagerEventIds id )
		{
			// Must be balanced by EndEventProgress with the same id, or InProgress keeps reporting
			// that event as running.
			base.IncrementInProgress( (int)id );
		}

		internal void EndEventProgress( DockManagerEventIds id )
		{
			base.DecrementInProgress( (int)id );
		}

		/// <summary>
		/// Returns whether the specified event is enabled.
		/// </summary>
		internal bool IsEventEnabled( DockManagerEventIds id )
		{
			// Internal alias that goes through the public enum overload to the base index check.
			return this.IsEnabled( id );
		}

			#endregion Internal Methods

		#endregion Methods
    } 
}
