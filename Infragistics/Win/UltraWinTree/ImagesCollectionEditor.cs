/*
 * Design-time editor for the images collection. Each time the editor asks for a new item, it shows
 * a file picker and loads the chosen file as a bitmap.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.ComponentModel.Design;

using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// A collection Editor for the ImagesCollection
    /// </summary>
    public class ImagesCollectionEditor : System.ComponentModel.Design.CollectionEditor 
    {
        /// <summary>
        /// Design Time constructor
        /// </summary>
        /// <param name="type"></param>
        public ImagesCollectionEditor(Type type) : base(type)
        {
        
        }
        /// <summary>
        /// Creates an Instance of the image Object
        /// </summary>
        protected override object CreateInstance(Type itemType)
        {
        

            // Instead of creating an instance of itemType, this asks the user for an image file.
            OpenFileDialog dlg = new OpenFileDialog();
            try
            {
            dlg.InitialDirectory = "c:\\";
            // Three filter entries are offered: all supported images, raster images, and
            // metafiles. FilterIndex is one-based, so the first entry is selected.
            dlg.Filter = "All image files (*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.ico,*.emf,*.wmf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.ico;*.emf;*.wmf|Bitmap files (*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.ico)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.ico|Metafiles(*.emf,*.wmf)|*.emf;*.wmf";
            dlg.FilterIndex = 1;
            // The process's current directory is put back after the dialog closes.
            dlg.RestoreDirectory = true;

            Image img = null;
            // Cancelling returns null to the collection editor.
            if (DialogResult.OK == dlg.ShowDialog())
            {
                if (dlg.FileName != null)
                {
                    // The file is loaded with the Bitmap constructor, which throws if the file
                    // cannot be read as an image.
                    img = new Bitmap(dlg.FileName);
                }
            }
            return img;
            }
            finally
            {
                dlg.Dispose();
            }
        }
    }
}
