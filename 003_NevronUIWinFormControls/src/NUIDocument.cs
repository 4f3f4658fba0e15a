/*
 * Models a document: its text, key, ID, icons and a client control. The client control sits inside
 * a panel that docks to fill whatever host it is parented to. SetHost moves that panel into the
 * host control, and the setters for Text, ImageIndex, Icon, SmallIcon and Client notify the host
 * by property name when the value changes. Activation events are forwarded to the document
 * manager, if one is set. Shared default icons, loaded in the static constructor, stand in when
 * the document has no icon of its own. Host, manager, panel, client and tag are marked
 * NonSerialized.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using Nevron.Utility;


namespace Nevron.UI.WinForm.Controls
{
    /// <summary>
    /// Represents a document that can be shown by a document host.
    /// </summary>
    [Serializable]
    public class NUIDocument : NDisposableObject
    {        
		#region Constructors

		public NUIDocument()
		{
            m_sText = "Document";
            m_sKey = null;
            m_PrefferedBounds = Rectangle.Empty;


            // Each new document gets a fresh GUID. The ID setter can replace it later.
            m_ID = Guid.NewGuid();

            m_Panel = new Panel();

            // Fill docking makes the panel, and with it the client, take the host's whole area.
            m_Panel.Dock = DockStyle.Fill;
		}

		public NUIDocument(string text) : this()
		{
			m_sText = text;
		}
        
		public NUIDocument(string text, int imageIndex) : this(text)
        {
            m_sText = text;
            m_ImageIndex = imageIndex;
        }

		public NUIDocument(string text, int imageIndex, Control client) : this(text, imageIndex)
		{
            m_Client = client;
			// The client lives inside the panel, so it follows the panel when SetHost reparents
			// it.
			m_Panel.Controls.Add(client);
		}

        public NUIDocument(string text, int imageIndex, Control client, Icon icon) : this(text, imageIndex, client)
        {
            m_Icon = icon;
        }

        static NUIDocument()
        {
            // The large default icon is loaded from an embedded resource. The small one is derived
            // from it at the system's small icon size.
            s_DefaultIcon = new Icon(typeof(NUIDocument), "Resources.DefaultDocument.ico");
            s_DefaultSmallIcon = new Icon(s_DefaultIcon, SystemInformation.SmallIconSize);
        }
		#endregion

		#region Removal & Destruction
		
		protected override void PerformDispose()
		{
			// Only the document's own icons are disposed; the shared defaults are left alone.
			// Exceptions while disposing them are swallowed.
			base.PerformDispose ();

            try
            {
                if (m_Icon != null)
                    m_Icon.Dispose();

                if (m_SmallIcon != null)
                    m_SmallIcon.Dispose();
            }
            catch { }
		}

		#endregion

        #region Serialization
        public override string ToString()
        {
            return "NUIDocument; Text: " + m_sText + "; Key: " + m_sKey;
        }

		#endregion

        #region Interop
        
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void SetHost(INUIDocumentHost host)
        {
            // Only a host that is a Control receives the panel. A null or non-control host
            // detaches the panel from any parent. The MDI client calls this with null when it
            // destroys the child that still hosts this document.
            this.m_Host = host;

            if (host is Control)
                m_Panel.Parent = (Control)host;

            else
                m_Panel.Parent = null;
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public virtual void OnActivating()
        {
            // Does nothing without a manager.
            if (m_Manager != null)
                m_Manager.OnDocumentActivating(this);
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public virtual void OnActivated()
        {
            if (m_Manager != null)
                m_Manager.OnDocumentActivated(this);
        }
        
        #endregion

		#region Properties

        [System.Xml.Serialization.XmlIgnore]
        public INUIDocumentHost Host
        {
            get
            {
                return m_Host;
            }
        }

        public string Text
        {
            get
            {
                return m_sText;
            }
            set
            {
                // Strings compare by value, so assigning equal text raises no notification.
                if (value == this.m_sText)
                    return;

                m_sText = value;

                if (m_Host != null)
                    m_Host.OnDocumentChanged("Text");
            }
        }


        public string Key
        {
            get
            {
                return m_sKey;
            }
            set
            {
                // Unlike Text, changing the key does not notify the host.
                this.m_sKey = value;
            }
        }

        public Guid ID
        {
            get
            {
                return m_ID;
            }
            set
            {
                m_ID = value;
            }
        }

        [System.Xml.Serialization.XmlIgnore]
        public object Tag
        {
            get
            {
                return m_Tag;
            }
            set
            {
                m_Tag = value;
            }
        }

		public int ImageIndex
		{
			get
			{
				return m_ImageIndex;
			}
			set
			{
                if (m_ImageIndex == value)
                    return;

				m_ImageIndex = value;

                if (m_Host != null)
                    m_Host.OnDocumentChanged("ImageIndex");
			}
		}

        public Icon Icon
        {
            get
            {
                return m_Icon;
            }
            set
            {
                // Icon compares by reference here. A replaced icon is not disposed by this setter.
                if (m_Icon == value)
                    return;

                m_Icon = value;

                if (m_Host != null)
                    m_Host.OnDocumentChanged("Icon");
            }
        }

        public Icon SmallIcon
        {
            get
            {
                return m_SmallIcon;
            }
            set
            {
                if (m_SmallIcon == value)
                    return;

                m_SmallIcon = value;

                if (m_Host != null)
                    m_Host.OnDocumentChanged("SmallIcon");
            }
        }

        [System.Xml.Serialization.XmlIgnore]
        public Icon CurrentIcon
        {
            get
            {
                // Falls back to the shared default, so the result is never null while that default
                // is set.
                if (m_Icon != null)
                    return m_Icon;

                return s_DefaultIcon;
            }
        }

        [System.Xml.Serialization.XmlIgnore]
        public Icon CurrentSmallIcon
        {
            get
            {
                if (m_SmallIcon != null)
                    return m_SmallIcon;

                return s_DefaultSmallIcon;
            }
        }

		[System.Xml.Serialization.XmlIgnore]
        public Control Client
		{
			get
			{
				return m_Client;
			}
			set
			{
				if (m_Client == value)
					return;

				// Swaps the control inside the panel, so the new client appears wherever the panel
				// is hosted.
				if (m_Client != null)
					m_Panel.Controls.Remove(m_Client);

				m_Client = value;

				if (m_Client != null)
					m_Panel.Controls.Add(m_Client);

                if (m_Host != null)
                    m_Host.OnDocumentChanged("Client");
			}
		}


        public Rectangle PrefferedBounds
        {
            get
            {
                return m_PrefferedBounds;
            }
            set
            {
                // Only stored; the host is not notified.
                m_PrefferedBounds = value;
            }
        }


        [System.Xml.Serialization.XmlIgnore]
        public INDocumentManager Manager
        {
            get
            {
                // Read-only here; the assembly sets the field directly.
                return m_Manager;
            }
        }

        /// <summary>
        /// Gets or sets the default icon, which would be returned by CurrentIcon if no icon is set.
        /// </summary>
        public static Icon DefaultIcon
        {
            get
            {
                return s_DefaultIcon;
            }
            set
            {
                // Null is ignored, so the fallback returned by CurrentIcon stays set.
                if (value == null)
                    return;

                s_DefaultIcon = value;
            }
        }

        /// <summary>
        /// Gets or sets the default small icon, which would be returned by CurrentSmallIcon if no icon is set
        /// </summary>
        public static Icon DefaultSmallIcon
        {
            get
            {
                return s_DefaultSmallIcon;
            }
            set
            {
                if (value == null)
                    return;

                s_DefaultSmallIcon = value;
            }
        }

		#endregion

		#region Fields

		[ NonSerialized ] internal System.Windows.Forms.Control m_Client;
		[ NonSerialized ]internal bool m_Flag;
		
		[ NonSerialized ]internal INUIDocumentHost m_Host;
		[ NonSerialized ]internal INDocumentManager m_Manager;

		/// <summary>
		/// These fields, the ID and the icons are the state kept when the document is serialized.
		/// </summary>
		internal string m_sText;
        internal string m_sKey;

		internal int m_ImageIndex;

        internal System.Drawing.Rectangle m_PrefferedBounds;
        internal Icon m_Icon;
        internal Icon m_SmallIcon;


        internal Guid m_ID;

        [ NonSerialized ] internal System.Windows.Forms.Panel m_Panel;

        [ NonSerialized ] internal object m_Tag;

        [ NonSerialized ] internal static Icon s_DefaultIcon;
        [ NonSerialized ] internal static Icon s_DefaultSmallIcon;
		#endregion
    }
}
