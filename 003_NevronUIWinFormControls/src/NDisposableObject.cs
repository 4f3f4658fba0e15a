/*
 * Gives derived types a standard dispose pattern: Dispose() and the finalizer both route into
 * Dispose(bool), which runs the PerformDispose hook once and only on explicit disposal, tracking
 * progress in flags exposed as Disposing and Disposed. Derived classes put cleanup in
 * PerformDispose.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Windows.Forms;
using Nevron;
using Nevron.UI;

namespace Nevron.UI.WinForm.Controls
{
    /// <summary>
    /// This class can be used as a base class for all disposable objects.
    /// </summary>
    [Serializable]
    public abstract class NDisposableObject : IDisposable
    {
        #region Constructors
        public NDisposableObject()
        {
            m_bDisposing = false;
            m_bDisposed = false;
        }
        ~NDisposableObject()
        {
            this.Dispose(false);
        }
        #endregion

        #region IDisposable Members
        public void Dispose()
        {
            this.Dispose(true);
            // Suppressing finalization after explicit disposal keeps the finalizer from calling
            // Dispose(false) later.
            GC.SuppressFinalize(this);
        }
        protected virtual void Dispose(bool disposing)
        {
            // Returns early on re-entry from PerformDispose or on a second call, so cleanup runs
            // at most once.
            if (m_bDisposing || m_bDisposed)
                return;

            // From the finalizer disposing is false, so PerformDispose is skipped and the object
            // is only marked disposed.
            if (disposing)
            {
                m_bDisposing = true;
                PerformDispose();
                m_bDisposing = false;
            }
            m_bDisposed = true;
        }
        protected virtual void PerformDispose()
        {
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets the Disposing flag for the object.
        /// </summary>
        [Browsable(false)]
        public virtual bool Disposing
        {
            get { return m_bDisposing; }
        }
        /// <summary>
        /// Gets the Disposed flag for the object.
        /// </summary>
        [Browsable(false)]
        public virtual bool Disposed
        {
            get { return m_bDisposed; }
        }
        #endregion

        #region Fields

        /// <summary>
        /// Not serialized, so a deserialized copy starts with both flags false.
        /// </summary>
        [NonSerialized]
        protected internal bool m_bDisposing;
        [NonSerialized]
        protected internal bool m_bDisposed;

        #endregion
    }
}
