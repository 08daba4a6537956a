/*
 * Subscribes .NET delegates to a COM object's outgoing event interface through the standard
 * connection-point mechanism and unsubscribes them again. The constructor stores the event source
 * as a connection-point container, and the first add_ call after construction, or after the last
 * handler has been removed, runs Init to look up the connection point and create the helper list.
 * Each add_ method advises one new sink helper per handler and records its cookie. Each remove_
 * method finds the first helper holding an equal delegate, unadvises it, and releases the
 * connection point once the shared list would become empty. Every add and remove runs under
 * Monitor on this instance.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace TormeTor
{
    internal sealed partial class _IWebServerEvents_EventProvider : _IWebServerEvents_Event, IDisposable
    {
        /// <summary>
        /// Event source cast in the constructor. It is only used by Init and is kept for the
        /// lifetime of the provider, so Init can run again after a full unsubscribe.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One list shared by all eight event kinds, holding one sink helper per subscribed
        /// handler. It is null before the first subscription and after the last removal, and it is
        /// non-null exactly when m_ConnectionPoint is non-null.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Connection point obtained from the container for the event interface. A null value is
        /// what tells the add_ methods to call Init first.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Must run under the caller's lock. It is reached only from the add_ methods when
        /// m_ConnectionPoint is null.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pICP = null;
            // Interface identifier of the outgoing event interface, built from its sixteen bytes
            // and passed by reference to FindConnectionPoint.
            Guid guid = new Guid(new Byte[] { 0x99, 0x40, 0xE0, 0xE0, 0xF5, 0xA0, 0xD3, 0x11, 0x91, 0x14, 0x00, 0x10, 0x5A, 0x17, 0xB6, 0x08 });
            // The ComTypes declaration reports a failing result as an exception. In that case both
            // fields stay null and the next add_ call tries Init again.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out pICP);
            this.m_ConnectionPoint = pICP;
            // A fresh list replaces nothing live, because m_ConnectionPoint is null only initially
            // or after the last removal already nulled the list.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Entering the monitor on this serialises every add_ and remove_ method, so the list and
        /// the connection point are never changed by two threads at once.
        /// </summary>
        public void add_Error(_IWebServerEvents_ErrorEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // Lazy setup: the connection point is looked up on the first subscription rather
                // than in the constructor.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                
                // A separate helper is used for every handler, so each subscription has its own
                // connection and cookie rather than sharing one sink.
                _IWebServerEvents_SinkHelper helper = new _IWebServerEvents_SinkHelper();
                int adviseCookie;
                
                // If Advise throws, the helper has not yet been added to the list, so no unadvised
                // helper is left behind. The finally block still releases the lock.
                this.m_ConnectionPoint.Advise(helper,out adviseCookie);
                // The cookie is what Unadvise later needs to disconnect exactly this helper.
                helper.m_dwCookie = adviseCookie;
                helper.m_ErrorDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribes by a linear search over all helpers. If there is no match, nothing changes.
        /// </summary>
        public void remove_Error(_IWebServerEvents_ErrorEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            
            try
            {
                // Null means nothing is subscribed (never added, or all removed), so the call does
                // nothing.
                if (this.m_aEventSinkHelpers != null)
                {
                    // The count is captured before any removal. This is safe only because the loop
                    // breaks right after its single RemoveAt, so shifted indices are never read.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for(int i = 0; i<cnt; i++)
                    {
                        _IWebServerEvents_SinkHelper helper = (_IWebServerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        // Helpers created for other events leave this field null and are skipped.
                        // Delegate equality compares target and method, so a newly built delegate
                        // for the same method on the same object matches.
                        if ((helper.m_ErrorDelegate != null) && (helper.m_ErrorDelegate.Equals(handler) == true))
                        {
                            // The helper is dropped from the list before Unadvise. If Unadvise
                            // throws, the list no longer refers to it.
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // cnt counts helpers of every event kind. For example, with one Error
                            // and one Get handler, removing Error sees cnt 2 and keeps the
                            // connection point. Removing Get afterwards sees cnt 1, so the
                            // connection point is released.
                            if (cnt <= 1)
                            {
                                // The runtime callable wrapper is released, and both fields are
                                // nulled so the next add_ call goes through Init again.
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Only the first equal helper is removed. Adding the same handler
                            // twice creates two helpers with two cookies, so it takes two removals
                            // to disconnect both.
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same pattern as add_Error, except the delegate is stored in the helper's Head field.
        /// That field is what remove_Head later matches on.
        /// </summary>
        public void add_Head(_IWebServerEvents_HeadEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                
                _IWebServerEvents_SinkHelper helper = new _IWebServerEvents_SinkHelper();
                int adviseCookie;
                
                // Every subscription makes its own Advise call, so three Head handlers mean three
                // live connections on the source object.
                this.m_ConnectionPoint.Advise(helper,out adviseCookie);
                helper.m_dwCookie = adviseCookie;
                helper.m_HeadDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Mirrors remove_Error but matches only helpers whose Head field is set.
        /// </summary>
        public void remove_Head(_IWebServerEvents_HeadEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for(int i = 0; i<cnt; i++)
                    {
                        _IWebServerEvents_SinkHelper helper = (_IWebServerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_HeadDelegate != null) && (helper.m_HeadDelegate.Equals(handler) == true))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Release happens only when this was the last helper of any event
                            // kind, not the last Head handler.
                            if (cnt <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes a Get handler. The lock, lazy Init and per-handler helper work as in
        /// add_Error.
        /// </summary>
        public void add_Get(_IWebServerEvents_GetEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                
                _IWebServerEvents_SinkHelper helper = new _IWebServerEvents_SinkHelper();
                int adviseCookie;
                
                this.m_ConnectionPoint.Advise(helper,out adviseCookie);
                helper.m_dwCookie = adviseCookie;
                // The delegate is stored after Advise succeeds, so a failed Advise leaves no
                // helper recorded for this handler.
                helper.m_GetDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first helper whose Get delegate equals the handler. Other helpers keep their
        /// list order.
        /// </summary>
        public void remove_Get(_IWebServerEvents_GetEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for(int i = 0; i<cnt; i++)
                    {
                        _IWebServerEvents_SinkHelper helper = (_IWebServerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_GetDelegate != null) && (helper.m_GetDelegate.Equals(handler) == true))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // With cnt 1 the list becomes empty after RemoveAt, so the shared
                            // connection point is released here.
                            if (cnt <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes a Post handler by the same steps as the other add_ methods.
        /// </summary>
        public void add_Post(_IWebServerEvents_PostEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                
                _IWebServerEvents_SinkHelper helper = new _IWebServerEvents_SinkHelper();
                int adviseCookie;
                
                // The helper itself is handed to the connection point as the sink object, carrying
                // the cookie and the Post delegate.
                this.m_ConnectionPoint.Advise(helper,out adviseCookie);
                helper.m_dwCookie = adviseCookie;
                helper.m_PostDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribes a Post handler. A handler that was never added, or a call after everything
        /// was removed, changes nothing.
        /// </summary>
        public void remove_Post(_IWebServerEvents_PostEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for(int i = 0; i<cnt; i++)
                    {
                        _IWebServerEvents_SinkHelper helper = (_IWebServerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_PostDelegate != null) && (helper.m_PostDelegate.Equals(handler) == true))
                        {
                            // Removal and Unadvise both use the same helper, so the cookie passed
                            // back is the one Advise produced for it.
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes a Put handler. Init runs under the same lock, so concurrent first
        /// subscriptions cannot both look up the connection point.
        /// </summary>
        public void add_Put(_IWebServerEvents_PutEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                
                // A new helper always starts with only this event's delegate set, so it is matched
                // by remove_Put alone.
                _IWebServerEvents_SinkHelper helper = new _IWebServerEvents_SinkHelper();
                int adviseCookie;
                
                this.m_ConnectionPoint.Advise(helper,out adviseCookie);
                helper.m_dwCookie = adviseCookie;
                helper.m_PutDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribes a Put handler by searching the helpers in insertion order.
        /// </summary>
        public void remove_Put(_IWebServerEvents_PutEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for(int i = 0; i<cnt; i++)
                    {
                        _IWebServerEvents_SinkHelper helper = (_IWebServerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_PutDelegate != null) && (helper.m_PutDelegate.Equals(handler) == true))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Helpers of other event kinds keep the connection point alive,
                            // because cnt includes them.
                            if (cnt <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes a Request handler with its own helper and cookie.
        /// </summary>
        public void add_Request(_IWebServerEvents_RequestEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                
                _IWebServerEvents_SinkHelper helper = new _IWebServerEvents_SinkHelper();
                int adviseCookie;
                
                // The cookie returned here is the only way to disconnect this helper later.
                this.m_ConnectionPoint.Advise(helper,out adviseCookie);
                helper.m_dwCookie = adviseCookie;
                helper.m_RequestDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribes a Request handler. Only one matching helper is removed per call.
        /// </summary>
        public void remove_Request(_IWebServerEvents_RequestEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for(int i = 0; i<cnt; i++)
                    {
                        _IWebServerEvents_SinkHelper helper = (_IWebServerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_RequestDelegate != null) && (helper.m_RequestDelegate.Equals(handler) == true))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // For example, a lone Request helper gives cnt 1, so after removal the
                            // connection point is released and the list set to null.
                            if (cnt <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes a SessionInit handler by the shared add_ steps.
        /// </summary>
        public void add_SessionInit(_IWebServerEvents_SessionInitEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                
                _IWebServerEvents_SinkHelper helper = new _IWebServerEvents_SinkHelper();
                int adviseCookie;
                
                this.m_ConnectionPoint.Advise(helper,out adviseCookie);
                helper.m_dwCookie = adviseCookie;
                // Only the SessionInit field is set, so remove_SessionInit is the only remover
                // that can match this helper.
                helper.m_SessionInitDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribes a SessionInit handler. It does nothing if no helpers exist.
        /// </summary>
        public void remove_SessionInit(_IWebServerEvents_SessionInitEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for(int i = 0; i<cnt; i++)
                    {
                        _IWebServerEvents_SinkHelper helper = (_IWebServerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_SessionInitDelegate != null) && (helper.m_SessionInitDelegate.Equals(handler) == true))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes a SessionEnd handler. The lock is released in finally even if Init or Advise
        /// throws.
        /// </summary>
        public void add_SessionEnd(_IWebServerEvents_SessionEndEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                
                _IWebServerEvents_SinkHelper helper = new _IWebServerEvents_SinkHelper();
                int adviseCookie;
                
                this.m_ConnectionPoint.Advise(helper,out adviseCookie);
                helper.m_dwCookie = adviseCookie;
                helper.m_SessionEndDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribes the first SessionEnd helper with an equal delegate.
        /// </summary>
        public void remove_SessionEnd(_IWebServerEvents_SessionEndEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for(int i = 0; i<cnt; i++)
                    {
                        _IWebServerEvents_SinkHelper helper = (_IWebServerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_SessionEndDelegate != null) && (helper.m_SessionEndDelegate.Equals(handler) == true))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                // After this release, m_ConnectionPoint being null makes the next
                                // add_ look it up again from the stored container.
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes an Authenticate handler with its own advised helper.
        /// </summary>
        public void add_Authenticate(_IWebServerEvents_AuthenticateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                
                _IWebServerEvents_SinkHelper helper = new _IWebServerEvents_SinkHelper();
                int adviseCookie;
                
                this.m_ConnectionPoint.Advise(helper,out adviseCookie);
                helper.m_dwCookie = adviseCookie;
                // The delegate is recorded with the cookie in one helper, which is what
                // remove_Authenticate searches for.
                helper.m_AuthenticateDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribes an Authenticate handler by equality. A null handler never matches, because
        /// stored delegates that are null are skipped first.
        /// </summary>
        public void remove_Authenticate(_IWebServerEvents_AuthenticateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for(int i = 0; i<cnt; i++)
                    {
                        _IWebServerEvents_SinkHelper helper = (_IWebServerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_AuthenticateDelegate != null) && (helper.m_AuthenticateDelegate.Equals(handler) == true))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The cast requires the object to support the connection-point container interface,
        /// otherwise it throws here. A null container passes the cast, and the failure appears at
        /// the first add_ call instead.
        /// </summary>
        public _IWebServerEvents_EventProvider(Object container)
        {
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) container;
        }
        
        /// <summary>
        /// Only suppresses finalization. Advised helpers and the connection point stay as they are
        /// until each handler is removed through the remove_ methods.
        /// </summary>
        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }
    }
}
