/*
 * Gives the tree typed access to the shared event manager, which is keyed by the integer value of
 * each TreeEventIds member. Events can be switched on or off one at a time, or as the Before
 * group, the After group or all at once. ShouldRaise combines the master switch with the single
 * event's flag. BeginInProgress and EndInProgress bracket an event while it runs, so InProgress
 * can report it.
 */
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// Helper class for invoking event handlers
	/// </summary>
	/// <remarks>
	/// <p class="body">
	/// Individual events within the control may be enabled/disabled by using the IsEnabled/SetEnabled
	/// methods, specifying the the id of the event you are checking or setting.
	/// </p>
	/// <p class="body">
	/// Groups of events can also be enabled/dissabled by using the IsEnabled/SetEnabled methods
	/// specifying the group that should be effected.
	/// </p>
	/// <p class="body">
	/// Since an event can be suppressed for one owner yet other listeners will continue to receive notification,
	/// there is also a notion of in-progress. To determine whether an event is in progress you can call the InProgress
	/// method. This method will return true as long as the event being queried is in the process of being executed.
	/// </p>
	/// </remarks>
	public class TreeEventManager : EventManagerBase
	{
		/// <summary>
		/// The tree that owns this manager. It is fixed at construction.
		/// </summary>
		private readonly UltraTree tree;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="tree"><see cref="UltraTree"/></param>
		public TreeEventManager( UltraTree tree ) 
			: base( 21 )
		{
			this.tree = tree;
		}

		/// <summary>
		/// Gets the control in the same way as the Tree Property
		/// </summary>
        internal UltraTree Tree
		{
			get
			{
				return this.tree;
			}
		}

		/// <summary>
		/// Returns true if the specified event is in the process of being processed.
		/// This applies only to the specifed instance.
		/// </summary>
		/// <param name="eventid">The id of the event the check in progress status for.</param>
		/// <returns></returns>
		public bool InProgress( TreeEventIds eventid )
		{
			// Converts the id to the base class's integer index. The same conversion is used by
			// every typed overload below.
			return base.InProgress( (int)eventid );
		}

		/// <summary>
		/// Returns true if the specified event is enabled. 
		/// </summary>
		/// <param name="eventid">The id of the event the enabled status for.</param>
		public bool IsEnabled( TreeEventIds eventid )
		{
			return base.IsEnabled( (int)eventid );
		}

		/// <summary>
		/// Sets the enabled status for the specified event
		/// </summary>
		/// <param name="eventid">The id of the event the enabled status for.</param>
		/// <param name="enabled">The new enabled status</param>
		public void SetEnabled( TreeEventIds eventid, bool enabled )
		{
			base.SetEnabled( (int)eventid, enabled );
		}

		/// <summary>
		/// Returns true if any events within the specified group are enabled
		/// </summary>
		/// <param name="group">The group to check if any member is enabled</param>
		/// <returns></returns>
		public bool IsEnabled( EventGroups group )
		{
			// Any value other than the three known groups reports false.
			switch ( group )
			{
				case EventGroups.AllEvents:
					return base.AllEventsEnabled;
				case EventGroups.BeforeEvents:
                    // True if any event in the Before group is enabled.
                    return base.IsEnabled( BeforeEventIndexes );
				case EventGroups.AfterEvents:
					return base.IsEnabled( AfterEventIndexes );
				default:
					return false;
			}
		}

		/// <summary>
		/// Enables or disables all events for the specified group.
		/// </summary>
		/// <param name="group">The group to enable/disable</param>
		/// <param name="enabled">The new enabled status</param>
		public void SetEnabled( EventGroups group, bool enabled )
		{
			// Unknown group values are ignored without error.
			switch ( group )
			{
				case EventGroups.AllEvents:
					base.AllEventsEnabled = enabled;
					break;
				case EventGroups.BeforeEvents:
					base.SetEnabled( BeforeEventIndexes, enabled );
					break;
				case EventGroups.AfterEvents:
					base.SetEnabled( AfterEventIndexes, enabled );
					break;
			}
		}

        /// <summary>
        /// Cached collection of indexes for the events in the BeforeEvent Group
        /// </summary>
        private static int[] beforeEventIndexes = null;


        /// <summary>
        /// Cached collection of indexes for the events in the AfterEvent Group
        /// </summary>
        private static int[] afterEventIndexes = null;


        /// <summary>
        /// Built on first use and kept in a static field, so all tree instances share one array.
        /// Includes DoubleClick alongside the After events.
        /// </summary>
        private int[] AfterEventIndexes
		{
			get
			{
				if ( afterEventIndexes == null ) 
				{
					afterEventIndexes = new int [] 
					{
                        (int)TreeEventIds.AfterExpand, //after
                        (int)TreeEventIds.AfterLabelEdit, //after
						(int)TreeEventIds.AfterCollapse, //after
						(int)TreeEventIds.AfterCheck, //after
						(int)TreeEventIds.AfterSelect, //after
						(int)TreeEventIds.DoubleClick  //after
					};
				}

				return afterEventIndexes;
			}
		}

        /// <summary>
        /// Built lazily and shared like the After list. KeyPress is grouped with the Before events,
        /// so disabling Before events also disables KeyPress.
        /// </summary>
        private int[] BeforeEventIndexes
		{
			get
			{
				if ( beforeEventIndexes == null ) 
				{
					beforeEventIndexes = new int [] 
					{
						(int)TreeEventIds.BeforeLabelEdit,  //before
						(int)TreeEventIds.BeforeExpand, //before
						(int)TreeEventIds.BeforeCollapse, //before
						(int)TreeEventIds.KeyPress, //before
						(int)TreeEventIds.BeforeCheck, //before
						(int)TreeEventIds.BeforeSelect, //before
					};
				}

				return beforeEventIndexes;
			}
		}

		/// <summary>
		/// Must be paired with EndInProgress around the raise. Otherwise InProgress keeps reporting
		/// the event as running after it has finished.
		/// </summary>
		internal void BeginInProgress( TreeEventIds eid )
		{
			base.IncrementInProgress((int)eid);
		}

		
		internal void EndInProgress( TreeEventIds eid )
		{
			base.DecrementInProgress( (int)eid );
		}

		/// <summary>
		/// The master switch is checked first. An event is raised only when all events are enabled
		/// and its own flag is also on.
		/// </summary>
		internal bool ShouldRaise(  TreeEventIds eventId )
		{
			if (! this.AllEventsEnabled )
				return false;

			return this.IsEnabled(eventId);
		}

	}
}
