// Stands in for the suite's event manager base: events are switched on or off one by one, in
// groups or all at once, and each event counts how often it is in progress.
using System;

namespace Infragistics.Shared
{
	public abstract partial class EventManagerBase
	{
		private bool allEventsEnabled = true;
		private bool[] disabled;
		private int[] inProgress;

		protected EventManagerBase( int eventCount )
		{
			this.disabled = new bool[eventCount];
			this.inProgress = new int[eventCount];
		}

		public bool AllEventsEnabled
		{
			get { return this.allEventsEnabled; }
			set { this.allEventsEnabled = value; }
		}

		protected bool IsEnabled( int eventId )
		{
			return !this.disabled[eventId];
		}

		// A group is enabled only while every event in it is.
		protected bool IsEnabled( int[] eventIds )
		{
			foreach ( int id in eventIds )
			{
				if ( this.disabled[id] )
					return false;
			}
			return true;
		}

		protected void SetEnabled( int eventId, bool enabled )
		{
			this.disabled[eventId] = !enabled;
		}

		protected void SetEnabled( int[] eventIds, bool enabled )
		{
			foreach ( int id in eventIds )
				this.disabled[id] = !enabled;
		}

		protected bool InProgress( int eventId )
		{
			return this.inProgress[eventId] > 0;
		}

		protected void IncrementInProgress( int eventId )
		{
			this.inProgress[eventId]++;
		}

		protected void DecrementInProgress( int eventId )
		{
			if ( this.inProgress[eventId] > 0 )
				this.inProgress[eventId]--;
		}
	}
}
