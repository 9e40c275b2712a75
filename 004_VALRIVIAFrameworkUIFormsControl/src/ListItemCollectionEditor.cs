/*
 * Collection editor that the designer opens for ListItemCollection, built for the type it is
 * given.
 */
using System;
using System.ComponentModel.Design;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	public class ListItemCollectionEditor : CollectionEditor
	{
		public ListItemCollectionEditor(Type T) : base(T)
		{}
	}
}
