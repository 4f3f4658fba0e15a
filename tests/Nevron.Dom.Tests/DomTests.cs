/*
 * Exercises the document object model on a small tree that is built anew for each test, since
 * xUnit creates one instance per test: a document holding group G with shapes A and B, followed by
 * shape C. Tests change the tree through its own methods and compare the result as concatenated
 * names from Tree or Names, so a layout reads as one string such as "DocumentGABC". Most tests
 * work through the document's history service, whose undo stack the constructor empties, so counts
 * of undo entries start at zero. NamePrefixFilter and RedFillConverter feed the filtering and
 * conversion calls.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using System.Runtime.Serialization;
using Nevron.Dom;
using Nevron.Utility;
using DomModel;
using Xunit;

namespace Nevron.Dom.Tests
{
	/// <summary>
	/// Passes shapes with the given name prefix.
	/// </summary>
	class NamePrefixFilter : NFilter
	{
		public NamePrefixFilter(string prefix) { m_Prefix = prefix; }
		/// <summary>
		/// Objects that are not INNamed fail. The rest pass when their Name starts with the prefix,
		/// so "A" passes A and A2 but not GA.
		/// </summary>
		public override bool Filter(object obj) { INNamed n = obj as INNamed; return n != null && n.Name.StartsWith(m_Prefix); }
		string m_Prefix;
	}

	/// <summary>
	/// Replaces every fill by a red one.
	/// </summary>
	class RedFillConverter : NCompositeConverter
	{
		/// <summary>
		/// Answers any TFill with a fresh fill whose m_Color field holds "Red" and returns every
		/// other object unchanged, so only fills are swapped when a converter runs it.
		/// </summary>
		public override object Convert(object obj)
		{
			TFill fill = new TFill();
			fill.m_Color = "Red";
			return obj is TFill ? fill : obj;
		}
	}

	public class DomTests
	{
		#region Helpers

		TDocument m_Doc = new TDocument();
		TGroup m_G;
		TShape m_A, m_B, m_C;

		/// <summary>
		/// Document { G { A, B }, C }.
		/// </summary>
		public DomTests()
		{
			m_G = new TGroup("G");
			m_A = new TShape("A");
			m_B = new TShape("B");
			m_C = new TShape("C");
			m_G.AddChild(m_A);
			m_G.AddChild(m_B);
			m_Doc.AddChild(m_G);
			m_Doc.AddChild(m_C);
			// Whatever building the tree put on the undo stack is dropped here. Tests that assert
			// Single or Empty on UndoStack, or count Undo calls, depend on starting from nothing.
			History.UndoStack.Clear();
		}

		NElementHistoryService History { get { return m_Doc.History; } }

		/// <summary>
		/// Appends each Name with no separator, so G then C gives "GC" and an empty enumeration
		/// gives "". Every item must implement INNamed or the cast throws.
		/// </summary>
		string Names(IEnumerator e)
		{
			string s = "";
			while (e.MoveNext())
				s += ((INNamed)e.Current).Name;
			return s;
		}

		string Tree()
		{
			// Walks pre-order from the document itself, so its own name comes first.
			return Names(new NNodeTreeEnumerator(m_Doc, TreeTraversalOrder.DepthFirstPreOrder));
		}

		#endregion

		#region Jobs

		[Fact]
		public void NodeTreeContracts()
		{
			Assert.Same(m_G, m_A.ParentNode);
			Assert.Same(m_Doc, m_A.RootNode);
			// Depth -1 searches the whole tree, so B is found two levels down.
			Assert.Same(m_B, m_Doc.GetDescendantFromUniqueId(m_B.UniqueId, -1));
			Assert.Same(m_B, m_Doc.GetElementFromUniqueId(m_B.UniqueId));
			Assert.Same(m_C, m_Doc.GetChildFromId(m_C.Id));
			// With depth 0 the search covers only direct children, so A, a grandchild, is not
			// found.
			Assert.Null(m_Doc.GetDescendantFromId(m_A.Id, 0));
		}

		[Fact]
		public void ChildListRegistersFiresAndRecords()
		{
			ArrayList inserted = new ArrayList();
			m_Doc.EventSinkService.NodeInserted += delegate(NChildNodeEventArgs e) { inserted.Add(e); };
			TShape d = new TShape("D");
			// Index 1 puts D between A and B inside G, which the next assertion reads as
			// "DocumentGADBC".
			m_G.InsertChild(1, d);
			Assert.Equal("DocumentGADBC", Tree());
			Assert.Same(d, m_Doc.GetElementFromId(d.Id));
			Assert.Single(inserted);
			// The insertion is one undo entry. Undoing it removes D, drops it from the unique-id
			// lookup and leaves its Id at -1.
			Assert.True(History.Undo());
			Assert.Equal("DocumentGABC", Tree());
			Assert.Null(m_Doc.GetElementFromUniqueId(d.UniqueId));
			Assert.Equal(-1, d.Id);
		}

		[Fact]
		public void TraversalOrders()
		{
			// Breadth-first visits level by level: the document, then G and C, then A and B.
			Assert.Equal("DocumentGCAB", Names(new NNodeTreeEnumerator(m_Doc, TreeTraversalOrder.BreadthFirst)));
			Assert.Equal("DocumentGABC", Names(new NNodeTreeEnumerator(m_Doc, TreeTraversalOrder.DepthFirstPreOrder)));
			// Post-order puts each parent after its children, so the document comes last.
			Assert.Equal("ABGCDocument", Names(new NNodeTreeEnumerator(m_Doc, TreeTraversalOrder.DepthFirstPostOrder)));
			// GetEnumerator with a null filter yields only the document's direct children.
			Assert.Equal("GC", Names(m_Doc.GetEnumerator(null)));
		}

		[Fact]
		public void TypedLists()
		{
			// Depth -1 gathers all four descendants: G, A, B and C.
			NNodeList list = m_Doc.Descendants(null, -1);
			Assert.Equal(4, list.Count);
			// A is already listed, so the count stays at four.
			list.AddNoDublicates(m_A);
			Assert.Equal(4, list.Count);
			Assert.Equal(1, list.FilterCount(new NamePrefixFilter("A")));
			// Removing G's children, A and B, leaves G and C, which is why the list no longer
			// intersects a list holding A.
			list.RemoveRange(m_G.Children(null));
			Assert.Equal("GC", Names(list.GetEnumerator()));
			Assert.False(list.IntersectsWith(new NNodeList(new INNode[] { m_A })));

			NOperationStack stack = new NOperationStack();
			for (int i = 0; i < 3; i++)
				stack.Push(new NTransaction("t" + i));
			// Depth 2 drops the oldest entry, t0, and keeps t1 under t2. Pop then returns t2, Peek
			// sees t1, and one entry remains.
			stack.EnforceDepth(2);
			Assert.Equal("t2", stack.Pop().Description);
			Assert.Equal("t1", stack.Peek().Description);
			Assert.Single(stack);
		}

		[Fact]
		public void AttributeChangeIsNamedObservedAndUndone()
		{
			ArrayList seen = new ArrayList();
			m_Doc.EventSinkService.NodeAttributePropertyChanged += delegate(NNodeAttributePropertyEventArgs e) { seen.Add(e.AttributeName + "." + e.PropertyName); };
			Assert.Equal("Fill", m_A.Fill.FullAttributeName);
			Assert.Same(m_A, m_A.Fill.OwnerElement);
			// Setting the colour through the Color property raises one
			// NodeAttributePropertyChanged event, named "Fill.Color" after the attribute and the
			// property. It also records an undo entry from the default "White".
			m_A.Fill.Color = "Blue";
			Assert.Equal(new object[] { "Fill.Color" }, seen.ToArray());
			Assert.True(History.Undo());
			Assert.Equal("White", m_A.Fill.Color);
			Assert.True(History.Redo());
			Assert.Equal("Blue", m_A.Fill.Color);

			// The clone keeps the colour but is detached, with no attribute container and no
			// history service.
			TFill clone = (TFill)m_A.Fill.Clone();
			Assert.Equal("Blue", clone.Color);
			Assert.Null(clone.AttributeContainer);
			Assert.Null(clone.HistoryService);
		}

		[Fact]
		public void ValueFormatting()
		{
			NNumericValueFormatter numeric = new NNumericValueFormatter(NumericValueFormat.Currency);
			// A fixed culture keeps the currency symbol and separators independent of the
			// machine's settings.
			numeric.CultureInfo = new CultureInfo("en-US");
			Assert.Equal("$1,234.50", numeric.FormatValue(1234.5));
			// Assigning an LCID as a string replaces CultureInfo, as the check on its name shows.
			numeric.CultureInfoLCIDXML = "1031";
			Assert.Equal("de-DE", numeric.CultureInfo.Name);

			NDateTimeValueFormatter date = new NDateTimeValueFormatter(DateTimeValueFormat.DateOnly);
			date.CultureInfo = new CultureInfo("en-US");
			// A double is read as an OLE Automation date, the way DateTime.FromOADate reads it,
			// and DateOnly drops the half day.
			Assert.Equal("12/31/1899", date.FormatValue(1.5));
			// A DateTime is formatted directly with the en-US short date pattern, which has no
			// leading zeros.
			Assert.Equal("3/4/2021", date.FormatValue(new DateTime(2021, 3, 4)));
		}

		[Fact]
		public void ServicesFindEachOtherAndPause()
		{
			NServiceManager manager = new NServiceManager();
			NNodeEventSinkService sink = new NNodeEventSinkService();
			THistoryService history = new THistoryService(m_Doc);
			manager.AddService(sink);
			manager.AddService(history);
			// Once both services are in one manager, the sink's reference provider resolves the
			// history service by its base type NElementHistoryService.
			Assert.Same(history, sink.GetReferenceProvider().ProvideReference(typeof(NElementHistoryService)));
			// A second service of the same type is refused with a plain Exception.
			Assert.Throws<Exception>(() => manager.AddService(new NNodeEventSinkService()));

			// Pause, resume and stop reach every service the manager holds; each call is checked
			// here on one service or the other.
			manager.PauseAllServices();
			Assert.Equal(ServiceStatus.Paused, sink.Status);
			manager.ResumeAllServices();
			Assert.Equal(ServiceStatus.Started, history.Status);
			manager.StopAllServices();
			Assert.Equal(ServiceStatus.Stopped, sink.Status);
		}

		[Fact]
		public void TransactionUndoRedo()
		{
			// Both changes inside the transaction become a single undo entry, which Undo and Redo
			// apply as a whole.
			History.StartTransaction("edit");
			m_A.Name = "A2";
			m_Doc.AddChild(new TShape("D"));
			Assert.True(History.Commit());
			Assert.Equal("DocumentGA2BCD", Tree());
			Assert.True(History.Undo());
			Assert.Equal("DocumentGABC", Tree());
			Assert.True(History.Redo());
			Assert.Equal("DocumentGA2BCD", Tree());
			Assert.Single(History.UndoStack);
		}

		[Fact]
		public void NodeEventsPerNodeAndBroadcast()
		{
			ArrayList log = new ArrayList();
			NNodeEventSinkService sink = m_Doc.EventSinkService;
			// This listener fires only for changes on A, and the expected log shows that it runs
			// before the sink-wide handler.
			sink.AddNodeEventListener("NodePropertyChanged", m_A, new NodePropertyEventHandler(delegate(NNodePropertyEventArgs e) { log.Add("node"); }));
			sink.NodePropertyChanged += delegate(NNodePropertyEventArgs e) { log.Add("all:" + e.PropertyName); };
			m_A.Name = "A2";
			m_B.Name = "B2";
			// A's rename reaches both handlers and B's reaches only the sink-wide one, giving
			// three entries.
			Assert.Equal(new object[] { "node", "all:Name", "all:Name" }, log.ToArray());
		}

		[Fact]
		public void IdentifiersAndNames()
		{
			// An element identifier survives a round trip through its string form and finds B
			// again.
			NIdentifier id = NIdentifier.FromString(new NElementIdentifier(m_B.Id).ToString());
			Assert.Same(m_B, id.FindInDocument(m_Doc));
			// An attribute identifier pairs an element id with an attribute name and resolves to
			// that attribute object.
			NIdentifier attr = NIdentifier.FromString(new NElementAttributeIdentifier(m_C.Id, "Fill").ToString());
			Assert.Same(m_C.Fill, attr.FindInDocument(m_Doc));
			// Registering a name returns the same key that a later lookup of that name gives.
			Assert.Equal(NNameRegistry.RegisterName("Registered"), NNameRegistry.GetNameKey("Registered"));
			Assert.Equal("A", NDomHelpers.GetNodeText(m_A));
		}

		#endregion

		#region History rules

		[Fact]
		public void NestedTransactionsCommitIntoTheOuterOne()
		{
			History.StartTransaction("outer");
			m_A.Name = "A2";
			// The inner transaction opens inside the outer one. Its commit folds B's rename into
			// the outer transaction, so nothing can be undone until the outer one commits.
			History.StartTransaction("inner");
			m_B.Name = "B2";
			Assert.True(History.Commit());
			Assert.False(History.CanUndo());
			Assert.True(History.Commit());
			// Both renames end up as one entry and are undone together.
			Assert.Single(History.UndoStack);
			Assert.True(History.Undo());
			Assert.Equal("DocumentGABC", Tree());
		}

		[Fact]
		public void RollbackRevertsAndEmptyCommitLeavesNoEntry()
		{
			History.StartTransaction("t");
			m_A.Name = "A2";
			m_G.RemoveChild(m_B);
			// Rollback reverts both the rename and the removal, and leaves no undo entry.
			History.Rollback();
			Assert.Equal("DocumentGABC", Tree());
			Assert.Empty(History.UndoStack);

			History.StartTransaction("empty");
			// Committing a transaction that holds no changes succeeds but pushes nothing.
			Assert.True(History.Commit());
			Assert.Empty(History.UndoStack);
			// With no transaction open, Commit and Rollback both throw InvalidOperationException.
			Assert.Throws<InvalidOperationException>(() => History.Commit());
			Assert.Throws<InvalidOperationException>(() => History.Rollback());
		}

		[Fact]
		public void UndoDepthAndRedoClearing()
		{
			// With two levels, the renames A to 1, 1 to 2 and 2 to 3 keep only the last two
			// entries. Two undos therefore stop at "1", and a third returns false.
			History.MaxUndoLevels = 2;
			m_A.Name = "1";
			m_A.Name = "2";
			m_A.Name = "3";
			Assert.Equal(2, History.UndoStack.Count);
			Assert.True(History.Undo());
			Assert.True(History.Undo());
			Assert.False(History.Undo());
			Assert.Equal("1", m_A.Name);
			m_B.Name = "x";
			Assert.False(History.CanRedo());
			Assert.Throws<ArgumentOutOfRangeException>(() => History.MaxUndoLevels = 0);
		}

		[Fact]
		public void PauseStopsRecordingAndNestsAndExtraResumeIsHarmless()
		{
			// Pauses nest. After two Pause calls, the first Resume still leaves the service paused
			// and the second starts it again. The third, with nothing left to resume, is accepted
			// and leaves it started.
			History.Pause();
			History.Pause();
			// This rename is made while paused and is never recorded, which the empty stack below
			// confirms.
			m_A.Name = "A2";
			History.Resume();
			Assert.Equal(ServiceStatus.Paused, History.Status);
			History.Resume();
			History.Resume();
			Assert.Equal(ServiceStatus.Started, History.Status);
			Assert.Empty(History.UndoStack);
			m_A.Name = "A3";
			Assert.True(History.CanUndo());
		}

		[Fact]
		public void UndoAndRedoKeepTheCallersReferences()
		{
			// Undo and Redo re-insert the very objects the test holds, not copies, so later calls
			// on m_A and d still act on the tree.
			m_G.RemoveChild(m_A);
			Assert.True(History.Undo());
			Assert.Same(m_A, m_G.GetChildAt(0));
			Assert.True(History.Redo());
			Assert.True(History.Undo());
			m_A.Name = "A2";
			m_G.RemoveChild(m_A);
			TShape d = new TShape("D");
			m_Doc.AddChild(d);
			Assert.True(History.Undo());
			Assert.True(History.Redo());
			// This removal finds d in the document because Redo put back the same object the test
			// holds.
			m_Doc.RemoveChild(d);
			Assert.Equal("DocumentGBC", Tree());
		}

		[Fact]
		public void StateRecordsRestoreWholeOrSelectedStateAndKeepReferences()
		{
			// Snapshots all of A's state before the direct field writes that follow. Undoing
			// restores the name and fill colour without losing A's parent or the fill's owner
			// link.
			History.RecordElementStateChange("whole", m_A, null);
			m_A.m_Name = "X";
			m_A.Fill.m_Color = "Red";
			// Records only B's m_Tag field, so undo resets just the tag.
			History.RecordElementStateChange("fields", m_B, new[] { "m_Tag" }, null);
			m_B.Tag = "t";
			// Records only C's Fill attribute.
			History.RecordAttributeStateChange("fill", m_C, "Fill", null);
			m_C.Fill.m_Color = "Blue";
			// Undo runs newest first: C's fill, then B's tag, then A's whole state.
			Assert.True(History.Undo());
			Assert.Equal("White", m_C.Fill.Color);
			Assert.True(History.Undo());
			Assert.Null(m_B.Tag);
			Assert.True(History.Undo());
			Assert.Equal("A", m_A.Name);
			Assert.Equal("White", m_A.Fill.Color);
			Assert.Same(m_G, m_A.ParentNode);
			Assert.Same(m_A, m_A.Fill.OwnerElement);
			// Redo reapplies the state A had after the field writes, which brings back "Red".
			Assert.True(History.Redo());
			Assert.Equal("Red", m_A.Fill.Color);
		}

		[Fact]
		public void SetChildIndexAndRemoveAllAreUndone()
		{
			// Moving G to index 1 returns its old index, 0, and puts it after C.
			Assert.Equal(0, m_Doc.SetChildIndex(m_G, 1));
			Assert.Equal("DocumentCGAB", Tree());
			// Removing both of G's children is one undo entry: one Undo restores A and B, and the
			// next undoes the move.
			m_G.RemoveAllChildren();
			Assert.Equal("DocumentCG", Tree());
			Assert.True(History.Undo());
			Assert.Equal("DocumentCGAB", Tree());
			Assert.True(History.Undo());
			Assert.Equal("DocumentGABC", Tree());
		}

		[Fact]
		public void InsertRules()
		{
			// A bare INNode such as TNode is refused with InvalidOperationException.
			Assert.Throws<InvalidOperationException>(() => m_Doc.AddChild(new TNode()));
			// C is not G's child, so removing it from G throws ArgumentException. An index past
			// the last child throws IndexOutOfRangeException.
			Assert.Throws<ArgumentException>(() => m_G.RemoveChild(m_C));
			Assert.Throws<IndexOutOfRangeException>(() => m_G.RemoveChildAt(5));
		}

		/// <summary>
		/// A minimal INNode that is its own root and has no parent.
		/// </summary>
		class TNode : INNode
		{
			public INNode RootNode { get { return this; } }
			public INNode ParentNode { get { return null; } }
		}

		#endregion

		#region Node event rules

		[Fact]
		public void ChangingEventsCancel()
		{
			// A's per-node changing listener cancels every rename of A. The sink-wide attribute
			// handler cancels only a change to "Black".
			m_Doc.EventSinkService.AddNodeEventListener("NodePropertyChanging", m_A, new NodePropertyCancelEventHandler(delegate(NNodePropertyCancelEventArgs e) { e.Cancel = true; }));
			m_Doc.EventSinkService.NodeAttributePropertyChanging += delegate(NNodeAttributePropertyCancelEventArgs e) { e.Cancel = (string)e.NewValue == "Black"; };
			m_A.Name = "A2";
			m_B.Name = "B2";
			m_B.Fill.Color = "Black";
			Assert.Equal("A", m_A.Name);
			Assert.Equal("B2", m_B.Name);
			Assert.Equal("White", m_B.Fill.Color);
			// Only B's accepted rename reached the undo stack; the two cancelled changes left
			// nothing.
			Assert.Single(History.UndoStack);
		}

		[Fact]
		public void ListenersRemovedFilteredStoppedAndNamesChecked()
		{
			int count = 0;
			NNodeEventSinkService sink = m_Doc.EventSinkService;
			NodePropertyEventHandler handler = delegate(NNodePropertyEventArgs e) { count++; };
			sink.AddNodeEventListener("NodePropertyChanged", m_A, handler);
			sink.AddNodeEventListener("NodePropertyChanged", m_B, handler);
			// Removing the listener from A leaves the same handler on B, so only B's rename is
			// counted.
			sink.RemoveNodeEventListener("NodePropertyChanged", m_A, handler);
			m_A.Name = "A2";
			m_B.Name = "B2";
			Assert.Equal(1, count);
			// The filter passes only names starting with "A", so B's rename raises nothing.
			sink.NodeFilter = new NamePrefixFilter("A");
			m_B.Name = "B3";
			sink.NodeFilter = null;
			// A stopped sink delivers nothing, so B4 is not counted either.
			sink.Stop();
			m_B.Name = "B4";
			Assert.Equal(1, count);
			Assert.Throws<ArgumentException>(() => sink.AddNodeEventListener("NoSuchEvent", m_A, handler));
		}

		#endregion

		#region Traversal rules

		[Fact]
		public void TraversalFilterDepthAndReverse()
		{
			NamePrefixFilter filter = new NamePrefixFilter("B");
			// The filter drops nodes that don't match, but the walk still goes below them, so B
			// under G is found.
			Assert.Equal("B", Names(new NNodeTreeEnumerator(m_Doc, filter, -1, TreeTraversalOrder.BreadthFirst)));
			// Depth 1 stops the walk below the document's children, giving the document, G and C.
			Assert.Equal("DocumentGC", Names(new NNodeTreeEnumerator(m_Doc, null, 1, TreeTraversalOrder.DepthFirstPreOrder)));
			// The reverse enumerator takes each level right to left: the document, C, G, then B
			// and A.
			Assert.Equal("DocumentCGBA", Names(new NReverseNodeTreeEnumerator(m_Doc, TreeTraversalOrder.BreadthFirst)));
			// Depth 0 counts only the direct children, G and C.
			Assert.Equal(2, m_Doc.DescendantsCount(null, 0));
			Assert.True(m_Doc.IsDescendant(m_B, -1));
			// B is a grandchild, so it is not a descendant within depth 0.
			Assert.False(m_Doc.IsDescendant(m_B, 0));
		}

		[Fact]
		public void NodeTreeQueries()
		{
			Assert.True(NNodeTree.IsAncestorOfNode(m_Doc, m_B));
			Assert.False(NNodeTree.IsAncestorOfNode(m_B, m_B));
			// B is two steps below the document: G, then B.
			Assert.Equal(2, NNodeTree.DepthFromAncestor(m_Doc, m_B));
			// C is not an ancestor of B, so the depth query throws.
			Assert.Throws<ArgumentException>(() => NNodeTree.DepthFromAncestor(m_C, m_B));
			Assert.Same(m_G, NNodeTree.FirstAncestor(m_B, new NamePrefixFilter("G")));
			// The path starts below the ancestor, so its first entry is G, not the document.
			Assert.Same(m_G, NNodeTree.PathFromAncestor(m_Doc, m_B)[0]);
		}

		[Fact]
		public void AttributeEnumeratorHonoursOrder()
		{
			ArrayList owners = new ArrayList();
			// Every element here carries one fill, so a post-order walk over attributes lists the
			// fill owners in post-order node order: A, B, G, C, then the document.
			NNodeTreeAttributeEnumerator e = new NNodeTreeAttributeEnumerator(m_Doc, null, -1, TreeTraversalOrder.DepthFirstPostOrder);
			while (e.MoveNext())
				owners.Add(((TFill)e.Current).OwnerElement);
			Assert.Equal(new object[] { m_A, m_B, m_G, m_C, m_Doc }, owners.ToArray());
		}

		[Fact]
		public void NestedAttributesAreWalkedForwardToTheirDepthAndSetByPath()
		{
			// Root pairs inner with c, and inner pairs a with b, giving a two-level attribute
			// tree.
			TFill a = new TFill(), b = new TFill(), c = new TFill(), d = new TFill();
			TPair inner = new TPair(a, b);
			TPair root = new TPair(inner, c);

			ArrayList walked = new ArrayList();
			NForwardAttributeIterator iterator = new NForwardAttributeIterator(root);
			iterator.Reset();
			// MoveNext returns the next attribute, or null at the end. The walk is pre-order and
			// leaves out root itself.
			for (object attribute = iterator.MoveNext(); attribute != null; attribute = iterator.MoveNext())
				walked.Add(attribute);
			Assert.Equal(new object[] { inner, a, b, c }, walked.ToArray());

			NAttributeList list = new NAttributeList();
			// Depth 0 collects nothing; depth 1 collects root's direct children, inner and c.
			NAttributeTree.AccumulateDescendantAttributes(root, null, 0, list);
			Assert.Empty(list);
			NAttributeTree.AccumulateDescendantAttributes(root, null, 1, list);
			Assert.Equal(new object[] { inner, c }, new ArrayList(list).ToArray());

			// The dotted path is followed from root: First gives inner, and inner's Second is
			// replaced by d.
			NAttributeContainer.SetAttributeByName(root, "First.Second", d);
			Assert.Same(d, inner.Second);
		}

		#endregion

		#region Ids

		[Fact]
		public void IdsAreLowestFreeAndReused()
		{
			// Ids follow registration order from 0: G first, then A, B and C.
			Assert.Equal(new[] { 0, 1, 2, 3 }, new[] { m_G.Id, m_A.Id, m_B.Id, m_C.Id });
			m_G.RemoveChild(m_A);
			TShape d = new TShape("D");
			// Removing A freed id 1, so D takes that lowest free id rather than 4.
			m_Doc.AddChild(d);
			Assert.Equal(1, d.Id);
			// Rebuilding from G indexes only G's subtree. B stays findable at 2, but D, a child of
			// the document, is not.
			m_Doc.Index.Rebuild(m_G);
			Assert.Same(m_B, m_Doc.GetElementFromId(2));
			Assert.Null(m_Doc.GetElementFromId(d.Id));
			Assert.Throws<Exception>(() => m_Doc.RegisterElement(new TShape("E") { UniqueId = Guid.Empty }));
		}

		[Fact]
		public void UnregisteringAStrangerLeavesIdsAlone()
		{
			// A shape that was never registered has no id to free, so D still gets 4 and A keeps
			// 1.
			m_Doc.UnregisterElement(new TShape("E"));
			TShape d = new TShape("D");
			m_Doc.AddChild(d);
			Assert.Equal(4, d.Id);
			Assert.Same(m_A, m_Doc.GetElementFromId(1));
		}

		#endregion

		#region Licence-gated converter

		[Fact]
		public void AttributeConverterConstructorRefuses()
		{
			Assert.Throws<LicenseException>(() => new NNodeTreeAttributeConverter());
		}

		[Fact]
		public void AttributeConverterReplacesAttributesOfFilteredNodes()
		{
			// The converter is built without running a constructor. Running the constructor on it
			// afterwards still ends in LicenseException, which reflection wraps in
			// TargetInvocationException.
			NNodeTreeAttributeConverter converter = (NNodeTreeAttributeConverter)FormatterServices.GetUninitializedObject(typeof(NNodeTreeAttributeConverter));
			ConstructorInfo ctor = typeof(NNodeTreeAttributeConverter).GetConstructor(Type.EmptyTypes);
			TargetInvocationException refused = Assert.Throws<TargetInvocationException>(() => ctor.Invoke(converter, null));
			Assert.IsType<LicenseException>(refused.InnerException);

			// Only nodes whose names start with "B" pass, so the red fill replaces B's fill alone.
			// Convert returns the document itself, and the new fill is attached to B as its owner.
			converter.Converters.Add(new RedFillConverter());
			converter.NodeFilter = new NamePrefixFilter("B");
			Assert.Same(m_Doc, converter.Convert(m_Doc));
			Assert.Equal("Red", m_B.Fill.Color);
			Assert.Same(m_B, m_B.Fill.OwnerElement);
			Assert.Equal("White", m_A.Fill.Color);
			Assert.Throws<ArgumentNullException>(() => converter.AttributeFilter = null);
		}

		#endregion
	}
}
