/*
 * Main drives one document through building, an edit transaction, an undo and a redo, calling
 * Print after each stage; Print walks the nodes depth-first in pre-order and ends with the
 * history's undo and redo flags.
 */
using System;
using Nevron.Dom;
using DomModel;

namespace DomExample
{
	/// <summary>
	/// Builds a small node tree, changes it inside a history transaction, undoes and redoes,
	/// printing the tree each time.
	/// </summary>
	class Program
	{
		static void Main()
		{
			TDocument document = new TDocument();
			TGroup group = new TGroup("Group");
			group.AddChild(new TShape("Circle"));
			group.AddChild(new TShape("Square"));
			document.AddChild(group);
			TShape label = new TShape("Label");
			document.AddChild(label);
			NElementHistoryService history = document.History;
			// Emptying the undo stack keeps the building steps out of the history, so only the
			// transaction below can be undone.
			history.UndoStack.Clear();
			Print("Built", document);

			history.StartTransaction("Edit");
			label.Name = "Title";
			label.Fill.Color = "Yellow";
			group.RemoveChildAt(0);
			group.AddChild(new TShape("Triangle"));
			history.Commit();
			Print("Changed in one transaction", document);

			history.Undo();
			Print("Undone", document);

			history.Redo();
			Print("Redone", document);
		}

		static void Print(string title, TDocument document)
		{
			Console.WriteLine(title + ":");
			NNodeTreeEnumerator nodes = new NNodeTreeEnumerator(document, TreeTraversalOrder.DepthFirstPreOrder);
			while (nodes.MoveNext())
			{
				TShape shape = (TShape)nodes.Current;
				// Indent is two spaces per level below the document plus two: a shape inside
				// Group, at depth 2, gets six.
				Console.WriteLine(new string(' ', 2 * NNodeTree.DepthFromAncestor(document, shape) + 2) + NDomHelpers.GetNodeText(shape) + " (id " + shape.Id + ", fill " + shape.Fill.Color + ")");
			}
			Console.WriteLine("  undo: " + document.History.CanUndo() + ", redo: " + document.History.CanRedo());
		}
	}
}
