/*
 * A list of images for the tree that raises a LeftImages property change on every public add,
 * insert, remove or clear, and on changes inside the items it holds. Its custom serialization
 * writes a Count entry, one entry per image named by index, and a Tag. The serialization
 * constructor reads these back and re-adds images in entry order. CopyFrom rebuilds the list from
 * another collection, cloning the images.
 */
using System;
using System.Collections;

using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using System.Runtime.Serialization;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// Collection of Images. This class inherits from <see cref="DisposableObjectCollectionBase"/>.
    /// </summary>
    [ListBindable(false)]
    [Editor(typeof(ImagesCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
    [Serializable]	

	public class ImagesCollection : Shared.DisposableObjectCollectionBase, IList, ISerializable
	{
		#region Member Vars

		/// <summary>
		/// Default capacity used when no value is given. It is raised during deserialization to the
		/// stored count if that is larger.
		/// </summary>
		private int initialCapacity = 5;

		#endregion Member Vars

		#region Constructor (Internal)
		
		/// <summary>
		/// The capacity passed here is what InitialCapacity reports to the base collection.
		/// </summary>
		internal ImagesCollection( int initialCapacity )
		{
			this.initialCapacity = initialCapacity;
		}
		
		#endregion Contructor (Internal)

		#region Constructor (Private)
		
		/// <summary>
		/// Walks every serialized entry. Image entries are added in the order they are read, each
		/// through AddImage, so each one raises a change notification.
		/// </summary>
		protected ImagesCollection( SerializationInfo info, StreamingContext context)
		{
            foreach (SerializationEntry serEntry in info)
            {
                if (serEntry.ObjectType.IsSubclassOf(typeof(System.Drawing.Image)))
                {
                    System.Drawing.Image image = (System.Drawing.Image)Utils.DeserializeProperty(serEntry, typeof(System.Drawing.Image), null);
                    if (image != null)
                        this.AddImage(image);
                    continue;
                }

                // fall thru and handle the others
                //
                switch (serEntry.Name)
                {
                    case "Count":
                        // Capacity never shrinks below the default. For example, a stored Count of
                        // 3 leaves it at 5, while 12 raises it to 12.
                        this.initialCapacity = Math.Max(this.initialCapacity, (int)Utils.DeserializeProperty(serEntry, typeof(int), this.initialCapacity));
                        break;
                    case "Tag":
                        DeserializeTag(serEntry);
                        break;
                }
            }
		}

		/// <summary>
		/// Implements the ISerializable interface and is called back by the 
		/// serialization formatter when an object has to be serialized.
		/// </summary>
        void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The short assembly name written here is the name the tree's Binder remaps to the
            // loaded assembly on read.
            info.AssemblyName = "Infragistics.Win.UltraWinTree";

            Utils.SerializeProperty(info, "Count", this.Count);
            // Entries are named "0", "1" and so on. Only Count and Tag have fixed names, and the
            // reading constructor recognizes images by their type, not by name.
            for (int i = 0; i < this.Count; i++)
                Utils.SerializeProperty(info, i.ToString(), this[i]);

            this.SerializeTag(info);
        }

		#endregion Constructor (Private)

		#region IList Members

		object IList.this[int index]
		{
			get	{return this.GetItem(index);}
			set	
			{ 
				// Replacement removes and then inserts at the same position, so the item keeps its
				// index.
				RemoveAt( index );
				this.InsertImage( index, value );
			}
		}

		/// <summary>
		/// Returns false, the collection does not have a fixed size.
		/// </summary>
		public bool IsFixedSize
		{
			get { return false; }
		}

		/// <summary>
		/// Adds an image object to the collection
		/// </summary>
		/// <param name="value">The image to add</param>
		/// <returns>The index of the added image</returns>
		public int Add(object value)
		{	
			// Same as AddImage. Null is rejected and a change notification is raised.
			int index = this.AddImage( value );

			return index;
		}

		void IList.Remove(object value)
		{
			this.Remove(value);
		}

		/// <summary>
		/// Removes the image object at the specified location
		/// </summary>
		/// <param name="index">The index of the image to remove</param>
		public void RemoveAt(int index)
		{
            // Removes the item at the index and raises the same notification as Remove.
            this.List.RemoveAt(index);
            this.NotifyPropChange( PropertyIds.LeftImages, null );
        }

		void IList.Insert(int index, object value)
		{
			this.InsertImage( index, value );			
		}
	
		/// <summary>
		/// Returns or sets the image object at the specified location
		/// </summary>
		public object this[ int index ]
		{
			get	{return this.GetItem(index);}
			set	
			{ 
				this.RemoveAt( index );
				this.InsertImage( index, value );
			}
		}
	
		/// <summary>
		/// Returns a readable representation of the collection
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			// Always returns an empty string.
			return "";
		}

		#endregion IList Members

		/// <summary>
		/// Returns the capacity used by this collection
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected override int InitialCapacity
		{
			get
			{
				return this.initialCapacity;
			}
		}
		
		internal int AddImage( object image )
		{
			// Adds the item and then notifies. The notification comes only after the list has
			// changed.
			int newIndex = this.InternalAdd( image );

			this.NotifyPropChange( PropertyIds.LeftImages );

			return newIndex;
		}

		/// <summary>
		/// Provides internal capability to add image objects to the collection.
		/// </summary>
		/// <param name="image"></param>
		/// <returns></returns>
		protected int InternalAdd( object image )
		{
			// Null entries are never stored. Add and insert both throw ArgumentNullException.
			if ( image == null )
				throw new ArgumentNullException( ResourceStringManager.GetString( "LE_ArgumentNullException_1"  ) );

			return this.List.Add( image );
		}

        /// <summary>
        /// Provides internal capability to insert an item into a collection
        /// </summary>
        /// <param name="index">The index of the item</param>
        /// <param name="image">The image</param>
        protected void InternalInsert(int index, object image)
        {
            if (image == null)
                throw new ArgumentNullException(ResourceStringManager.GetString("LE_ArgumentNullException_2"));

            this.List.Insert(index, image);
        }

		/// <summary>
		/// Provides internal capability to clear the collection
		/// </summary>
		protected void InternalClear()
		{
			this.List.Clear();
		}

		/// <summary>
		/// Provides internal capability to remove an image object
		/// </summary>
		/// <param name="image">The image to remove</param>
		protected void InternalRemove( object image )
		{
			// Removing an item that is not in the list leaves the list unchanged.
			this.List.Remove( image );
		}


		private void InsertImage( int index, object value )
		{
			// Insert validates and stores the item before raising the notification.
			this.InternalInsert( index, value );
			this.NotifyPropChange( PropertyIds.LeftImages );
		}
        
        /// <summary>
		/// Clears the collection
		/// </summary>
		public void Clear()
		{
			this.InternalClear();
			this.NotifyPropChange( PropertyIds.LeftImages );
		}

		/// <summary>
		/// Removes the specified image object from the collection
		/// </summary>
		/// <param name="value">The object to remove</param>
		public void Remove( object value )
		{
			this.InternalRemove(value);
			// Unlike the other change paths, Remove passes null change info along with the
			// property id.
			this.NotifyPropChange( PropertyIds.LeftImages, null );
		}

		/// <summary>
		/// Returns an ImageEnumerator
		/// </summary>
		/// <returns></returns>
		public ImageEnumerator GetEnumerator()
		{
			return new ImageEnumerator( this );
		}

		/// <summary>
		/// Returns false, always false.
		/// </summary>
		public override bool IsReadOnly { get { return false; } }

		/// <summary>
		/// Can be overriden in derived classes
		/// </summary>
		/// <param name="propChangeInfo"></param>
		protected override void OnSubObjectPropChanged( Shared.PropChangeInfo propChangeInfo )
		{
			// Any change inside a held item is reported upward as a LeftImages change, with the
			// original change info attached.
			this.NotifyPropChange( PropertyIds.LeftImages, propChangeInfo );
		}

		#region Internal Methods

		/// <summary>
		/// Clears this list first, with a notification. It then adds through InternalAdd, so
		/// copying raises no per-item notifications.
		/// </summary>
		internal void CopyFrom( ImagesCollection source )
		{	
			if ( this.Count > 0 )
				this.Clear();

			if ( source.Count == 0 )
				return;
			
			for( int i = 0; i < source.Count; i++ )
			{
				System.Drawing.Image img = source[i] as System.Drawing.Image;

				// Image items are cloned, so the two collections do not share Image instances.
				// Other items are added as the same reference.
				if ( img == null )
					this.InternalAdd( source[i] );
				else
					this.InternalAdd( ((System.Drawing.Image)source[i]).Clone() );
			}
		}
		
		#endregion Internal Methods

		#region IList Members
		/// <summary>
		/// Explicit IList.Contains is passed straight to the base collection.
		/// </summary>
		bool System.Collections.IList.Contains(object value)
		{
			return base.Contains( value );
		}
		#endregion

	}

    /// <summary>
    /// Enumerator used to enumerate an images collection
    /// </summary>
    public class ImageEnumerator : Shared.DisposableObjectEnumeratorBase
	{
		/// <summary>
		/// Walks the collection through the shared base enumerator.
		/// </summary>
		internal ImageEnumerator( ImagesCollection images ) : base( images )
		{}



		/// <summary>
		/// Returns the current image object
		/// </summary>
		public object Current { get { return ((IEnumerator)this).Current; } }
	}

}
