/*
 * Keeps at most one designer-host transaction open at a time and tags it with a TransactionKind.
 * Begin refuses to open a transaction when this tracker or the host already has one. Commit or
 * cancel succeeds only when the caller passes the kind that opened the transaction, and both reset
 * the tracker so it can begin again. The host is looked up from the service provider on every call
 * instead of being cached.
 */
using System;
using System.ComponentModel.Design;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Helper class that tracks a single transaction of the 
	/// <see cref="IDesignerHost"/>.
	/// </summary>
	/// <remarks>
	/// <p class="body">
	/// You should manage adding and removing components from the 
	/// component tray within a Transaction.  This is an IDesignerHost 
	/// concept that ensures the all operations that have to do with 
	/// adding and removing components are managed in a changeset.  
	/// Each transaction can be canceled or commited so that changes 
	/// made to the IDesignerHost and the components the host controls 
	/// are rolled back on canceling or serialized to the windows form 
	/// designer cs code-behind on commit.
	/// </p>
	/// </remarks>
	internal class DesignerTransactionTracker
	{
		/// <summary>
		/// A non-null value means a transaction this tracker opened is still pending.
		/// </summary>
		private DesignerTransaction transaction = null;
		/// <summary>
		/// Set to Unknown whenever no transaction is open.
		/// </summary>
		private TransactionKind		transactionType = TransactionKind.Unknown;
		private IServiceProvider serviceProvider = null;

		/// <summary>
		/// Throws ArgumentNullException for a null provider, so every later GetService call has a
		/// provider.
		/// </summary>
		internal DesignerTransactionTracker( IServiceProvider provider )
		{
			if ( null == provider )
				throw new ArgumentNullException("provider", "Invalid provider specified");

			this.serviceProvider = provider;
		}
		internal bool		IsInTransaction
		{
			get { return ( null != this.transaction ); }
		}
		/// <summary>
		/// Returns false when no IDesignerHost service exists. Otherwise it reports transactions
		/// opened by anyone, not just this tracker.
		/// </summary>
		internal bool		IsHostInTransaction 
		{
			get
			{
				IDesignerHost host = this.serviceProvider.GetService(typeof(IDesignerHost)) as IDesignerHost;
				if ( null == host )
					return false;
				return host.InTransaction;
			}
		}
		internal TransactionKind TransactionType 
		{
			get { return this.transactionType; }
		}
		/// <summary>
		/// Returns false instead of nesting inside a transaction opened elsewhere. It also returns
		/// false when no host is available, leaving the tracker idle.
		/// </summary>
		internal bool		TryBeginTransaction( TransactionKind transactionType, string creationText )
		{
			if ( this.IsInTransaction )
				return false;
			if ( this.IsHostInTransaction )
				return false;

			IDesignerHost host = this.serviceProvider.GetService(typeof(IDesignerHost)) as IDesignerHost;
			if ( null == host )
				return false;
			this.transaction = host.CreateTransaction( creationText );
			this.transactionType = transactionType;
			return true;
		}
		/// <summary>
		/// If the kind does not match, nothing happens. For example, begin with kind A and commit
		/// with kind B returns false and leaves A's transaction open.
		/// </summary>
		internal bool		TryCommitTransaction( TransactionKind transactionType )
		{
			if ( !this.IsInTransaction )
				return false;
			if ( transactionType != this.transactionType )
			{
				return false;
			}


			this.transaction.Commit();
			// Clearing both fields afterwards lets a later TryBeginTransaction succeed.
			this.transactionType = TransactionKind.Unknown;
			this.transaction = null;

			return true;
		}
		internal bool		TryCancelTransaction( TransactionKind transactionType )
		{
			if ( !this.IsInTransaction )
				return false;
			if ( transactionType != this.transactionType )
			{
				return false;
			}

			// Cancel follows the same kind rule as commit and resets the tracker the same way.
			this.transaction.Cancel();
			this.transactionType = TransactionKind.Unknown;
			this.transaction = null;

			return true;
		}
	}
}
