/*
 * Bridges COM connection-point events to .NET delegates. Each handler attached through one of the
 * add methods gets its own new _ISTIEventsEvents_SinkHelper, which is advised on the connection
 * point for _ISTIEventsEvents and keeps that handler in the delegate field for its event. Init
 * looks up the connection point lazily, on the first add after construction or after the last
 * helper was removed. The helper list is created and dropped together with it, so the two fields
 * are either both null or both set. Every add and remove holds a monitor on this instance, so
 * attach and detach calls are serialized. Removing the last tracked helper releases the connection
 * point.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace BraveNex
{
	internal sealed partial class _ISTIEventsEvents_EventProvider : _ISTIEventsEvents_Event, System.IDisposable
	{
		/// <summary>
		/// Set once by the constructor and not cleared anywhere here. Init queries it for the
		/// connection point each time m_ConnectionPoint is null.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Holds one sink helper per successful add, in the order added. It is null until the first
		/// Init and is reset to null when the last helper is removed, so a null list also means no
		/// connection point is held.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// Filled lazily by Init and shared by every add and remove, since each Advise and Unadvise
		/// goes through it. It is released and nulled once the helper list empties.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Looks up the connection point for the _ISTIEventsEvents interface and starts an empty
		/// helper list. Callers run it only under the lock and only when m_ConnectionPoint is null,
		/// so it never replaces a list that still holds advised helpers.
		/// </summary>
		private void Init()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint;
			Guid tempGuid;
			// The GUID of the event interface type selects which outgoing interface the container
			// hands back. It is copied to a local because FindConnectionPoint takes it by ref.
			tempGuid = typeof(_ISTIEventsEvents).GUID;
			// If this call throws, neither field is touched, so m_ConnectionPoint stays null and
			// the next add tries the lookup again.
			this.m_ConnectionPointContainer.FindConnectionPoint(ref tempGuid, out tempConnectionPoint);
			this.m_ConnectionPoint = tempConnectionPoint;
			// The list is created after the connection point is stored, so it exists whenever a
			// connection point does.
			this.m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// Attaches one handler by advising a new sink helper on the connection point and recording
		/// it. Calling this twice with the same delegate advises two helpers with two cookies, and
		/// each one needs its own remove.
		/// </summary>
		public void add_OnSTITradeUpdateMsg(_ISTIEventsEvents_OnSTITradeUpdateMsgEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				// This Enter overload sets lockTaken only once the lock is held, so the finally
				// block exits the monitor only when this call actually owns it.
				System.Threading.Monitor.Enter(this, ref lockTaken);
				// This is true on the first add after construction and on the first add after the
				// last remove released everything.
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				// Advise registers the helper with the event source and returns the cookie that
				// Unadvise needs later. If Advise throws, the helper is never added to the list,
				// so nothing is left to undo.
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				// The cookie is stored on the helper because remove finds helpers by delegate, not
				// by cookie, and must pass this value back to Unadvise.
				tempSinkHelper.m_dwCookie = cookie;
				// Only this delegate field is assigned here, and remove_OnSTITradeUpdateMsg
				// matches helpers by this same field.
				tempSinkHelper.m_OnSTITradeUpdateMsgDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Detaches the first helper whose OnSTITradeUpdateMsg delegate equals handler and
		/// unadvises its cookie. If that helper was the last one, it also releases the connection
		/// point. A handler that was never added, or was already removed, leaves everything
		/// unchanged.
		/// </summary>
		public void remove_OnSTITradeUpdateMsg(_ISTIEventsEvents_OnSTITradeUpdateMsgEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				// A null list means no add has run since construction or since the last helper was
				// removed, so there is nothing to unadvise.
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				// Count is read once, before the loop. The loop always breaks right after
				// RemoveAt, so the shrunken list is never indexed past its new end.
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					// Delegate equality compares target and method, so a separately created
					// delegate for the same method and object also matches. Only the first match,
					// at the lowest index, is removed.
					if (sinkHelper.m_OnSTITradeUpdateMsgDelegate != null && sinkHelper.m_OnSTITradeUpdateMsgDelegate.Equals(handler))
					{
						// The entry leaves the list before Unadvise runs. If Unadvise throws, the
						// exception reaches the caller with the helper already out of the list,
						// and the finally block still releases the lock.
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						// Count is the size before RemoveAt, so 1 means the list is now empty.
						// Example: with helpers [A, B] for the same handler, the first remove
						// takes A with count 2 and keeps the connection point; the second sees
						// count 1, removes B and releases it.
						if (count == 1)
						{
							// Drops this object's reference to the COM connection point. Nulling
							// both fields afterwards restores the state the constructor left, so
							// the next add calls Init again.
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Follows the same attach steps, but the new helper carries the handler in
		/// m_OnSTIOrderUpdateMsgDelegate. Helpers for different events share one connection point
		/// and one list, each with its own cookie.
		/// </summary>
		public void add_OnSTIOrderUpdateMsg(_ISTIEventsEvents_OnSTIOrderUpdateMsgEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIOrderUpdateMsgDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Scans the shared list, and the field test skips helpers added for other events. Removing
		/// the last OrderUpdateMsg helper keeps the connection point while helpers for any other
		/// event remain, because count covers all of them.
		/// </summary>
		public void remove_OnSTIOrderUpdateMsg(_ISTIEventsEvents_OnSTIOrderUpdateMsgEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIOrderUpdateMsgDelegate != null && sinkHelper.m_OnSTIOrderUpdateMsgDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Holds the lock across Init, Advise and the list insert, so a concurrent remove cannot
		/// release the connection point between the lookup and the Advise that uses it.
		/// </summary>
		public void add_OnSTIOrderRejectMsg(_ISTIEventsEvents_OnSTIOrderRejectMsgEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIOrderRejectMsgDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// A null handler never matches, because Equals on a non-null delegate returns false for
		/// null, so the call returns with nothing changed.
		/// </summary>
		public void remove_OnSTIOrderRejectMsg(_ISTIEventsEvents_OnSTIOrderRejectMsgEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIOrderRejectMsgDelegate != null && sinkHelper.m_OnSTIOrderRejectMsgDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Each call creates its own helper even when other helpers exist, so the event source
		/// holds one advised sink per attached handler rather than one per event.
		/// </summary>
		public void add_OnSTIOrderConfirmMsg(_ISTIEventsEvents_OnSTIOrderConfirmMsgEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIOrderConfirmMsgDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Matches only on m_OnSTIOrderConfirmMsgDelegate, so a handler attached through a
		/// different event's add is not found or unadvised here.
		/// </summary>
		public void remove_OnSTIOrderConfirmMsg(_ISTIEventsEvents_OnSTIOrderConfirmMsgEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIOrderConfirmMsgDelegate != null && sinkHelper.m_OnSTIOrderConfirmMsgDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// OnSTITradeUpdate has its own handler type and helper field, separate from
		/// OnSTITradeUpdateMsg, so adding to one does not subscribe to the other.
		/// </summary>
		public void add_OnSTITradeUpdate(_ISTIEventsEvents_OnSTITradeUpdateEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTITradeUpdateDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Only the first equal delegate is removed per call. With the same handler attached three
		/// times, three calls are needed, and only the third releases the connection point, and
		/// only if no other helpers remain.
		/// </summary>
		public void remove_OnSTITradeUpdate(_ISTIEventsEvents_OnSTITradeUpdateEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTITradeUpdateDelegate != null && sinkHelper.m_OnSTITradeUpdateDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// If Init throws here, the exception leaves this method before any helper is created, and
		/// the finally block releases the lock.
		/// </summary>
		public void add_OnSTIOrderUpdate(_ISTIEventsEvents_OnSTIOrderUpdateEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIOrderUpdateDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// When the list exists but holds no matching OrderUpdate helper, the loop runs to count
		/// and ends without touching the connection point.
		/// </summary>
		public void remove_OnSTIOrderUpdate(_ISTIEventsEvents_OnSTIOrderUpdateEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIOrderUpdateDelegate != null && sinkHelper.m_OnSTIOrderUpdateDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// m_OnSTIOrderRejectDelegate is set after Advise has returned the cookie. The helper
		/// enters the list only when both steps have completed.
		/// </summary>
		public void add_OnSTIOrderReject(_ISTIEventsEvents_OnSTIOrderRejectEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIOrderRejectDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Runs under the same lock as every add, so reading count and deciding to release cannot
		/// interleave with a new Advise on another thread.
		/// </summary>
		public void remove_OnSTIOrderReject(_ISTIEventsEvents_OnSTIOrderRejectEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIOrderRejectDelegate != null && sinkHelper.m_OnSTIOrderRejectDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Writes into m_aEventSinkHelpers without a null check. It relies on Init having created
		/// the list whenever m_ConnectionPoint was null.
		/// </summary>
		public void add_OnSTIOrderConfirm(_ISTIEventsEvents_OnSTIOrderConfirmEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIOrderConfirmDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Unadvise receives the cookie that add_OnSTIOrderConfirm saved on this very helper, so
		/// only that one subscription is cancelled at the source.
		/// </summary>
		public void remove_OnSTIOrderConfirm(_ISTIEventsEvents_OnSTIOrderConfirmEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIOrderConfirmDelegate != null && sinkHelper.m_OnSTIOrderConfirmDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Attaching a shutdown handler after every other handler was removed triggers a fresh
		/// connection-point lookup, since the old one was released and nulled.
		/// </summary>
		public void add_OnSTIShutdown(_ISTIEventsEvents_OnSTIShutdownEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIShutdownDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Uses the same last-helper rule: the connection point is released only when this removal
		/// empties the list, whatever events the earlier helpers served.
		/// </summary>
		public void remove_OnSTIShutdown(_ISTIEventsEvents_OnSTIShutdownEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIShutdownDelegate != null && sinkHelper.m_OnSTIShutdownDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Returns nothing to the caller. The only handle to this subscription is the handler
		/// itself, which remove_OnSTILinkSymChange finds again by delegate equality.
		/// </summary>
		public void add_OnSTILinkSymChange(_ISTIEventsEvents_OnSTILinkSymChangeEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTILinkSymChangeDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Breaks right after the first match, so later helpers with an equal OnSTILinkSymChange
		/// delegate stay advised until further remove calls.
		/// </summary>
		public void remove_OnSTILinkSymChange(_ISTIEventsEvents_OnSTILinkSymChangeEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTILinkSymChangeDelegate != null && sinkHelper.m_OnSTILinkSymChangeDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Follows the same order as every other add: lock, lazy Init, Advise, store the cookie and
		/// delegate, then append. The remove methods depend on m_dwCookie already being set on
		/// every listed helper.
		/// </summary>
		public void add_OnSTIDrop(_ISTIEventsEvents_OnSTIDropEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIDropDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Returns early when no helpers exist, so calling this before any add, or again after the
		/// last remove, does nothing.
		/// </summary>
		public void remove_OnSTIDrop(_ISTIEventsEvents_OnSTIDropEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIDropDelegate != null && sinkHelper.m_OnSTIDropDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// OnSTITradeUpdateXML has its own handler type and helper field, so it is added and
		/// removed independently of OnSTITradeUpdate and OnSTITradeUpdateMsg.
		/// </summary>
		public void add_OnSTITradeUpdateXML(_ISTIEventsEvents_OnSTITradeUpdateXMLEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTITradeUpdateXMLDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// When the matched helper is the only one, the release happens after its Unadvise, so the
		/// connection point is still held when the cookie is handed back.
		/// </summary>
		public void remove_OnSTITradeUpdateXML(_ISTIEventsEvents_OnSTITradeUpdateXMLEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTITradeUpdateXMLDelegate != null && sinkHelper.m_OnSTITradeUpdateXMLDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Advises on the single connection point that Init found for the whole event interface.
		/// m_OnSTIOrderUpdateXMLDelegate is the only helper field this method sets.
		/// </summary>
		public void add_OnSTIOrderUpdateXML(_ISTIEventsEvents_OnSTIOrderUpdateXMLEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIOrderUpdateXMLDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Example: with list [X for OrderUpdate, Y for OrderUpdateXML], removing Y's handler here
		/// reads count 2, removes index 1, unadvises Y and keeps the connection point for X.
		/// </summary>
		public void remove_OnSTIOrderUpdateXML(_ISTIEventsEvents_OnSTIOrderUpdateXMLEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIOrderUpdateXMLDelegate != null && sinkHelper.m_OnSTIOrderUpdateXMLDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Nothing here checks for duplicates, so adding a handler already attached to
		/// OnSTIOrderRejectXML advises one more helper.
		/// </summary>
		public void add_OnSTIOrderRejectXML(_ISTIEventsEvents_OnSTIOrderRejectXMLEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIOrderRejectXMLDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Exceptions from Unadvise are not caught here, so they reach the caller. The lock is
		/// still released because Enter set lockTaken.
		/// </summary>
		public void remove_OnSTIOrderRejectXML(_ISTIEventsEvents_OnSTIOrderRejectXMLEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIOrderRejectXMLDelegate != null && sinkHelper.m_OnSTIOrderRejectXMLDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The new helper becomes the last list entry. When equal handlers are attached more than
		/// once, removal takes them back in the order they were added.
		/// </summary>
		public void add_OnSTIOrderConfirmXML(_ISTIEventsEvents_OnSTIOrderConfirmXMLEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIOrderConfirmXMLDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Nulling m_aEventSinkHelpers together with m_ConnectionPoint keeps the pair consistent:
		/// the next remove returns early, and the next add rebuilds both.
		/// </summary>
		public void remove_OnSTIOrderConfirmXML(_ISTIEventsEvents_OnSTIOrderConfirmXMLEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIOrderConfirmXMLDelegate != null && sinkHelper.m_OnSTIOrderConfirmXMLDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// If no connection point is held, this add creates one, so it can be the first or only
		/// subscription.
		/// </summary>
		public void add_OnSTIServiceDisconnected(_ISTIEventsEvents_OnSTIServiceDisconnectedEventHandler handler)
		{
			_ISTIEventsEvents_SinkHelper tempSinkHelper;
			int cookie;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				tempSinkHelper = new _ISTIEventsEvents_SinkHelper();
				cookie = 0;
				this.m_ConnectionPoint.Advise(tempSinkHelper, out cookie);
				tempSinkHelper.m_dwCookie = cookie;
				tempSinkHelper.m_OnSTIServiceDisconnectedDelegate = handler;
				this.m_aEventSinkHelpers.Add(tempSinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Applies the same matching, unadvise and release steps as the other removes, using
		/// m_OnSTIServiceDisconnectedDelegate.
		/// </summary>
		public void remove_OnSTIServiceDisconnected(_ISTIEventsEvents_OnSTIServiceDisconnectedEventHandler handler)
		{
			int index;
			int count;
			_ISTIEventsEvents_SinkHelper sinkHelper;
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers == null)
				{
					return;
				}
				count = this.m_aEventSinkHelpers.Count;
				for (index = 0; index < count; index++)
				{
					sinkHelper = (_ISTIEventsEvents_SinkHelper)this.m_aEventSinkHelpers[index];
					if (sinkHelper.m_OnSTIServiceDisconnectedDelegate != null && sinkHelper.m_OnSTIServiceDisconnectedDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(index);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Stores the event source as a connection-point container and performs no lookup, leaving
		/// that to the first add. The cast throws InvalidCastException if container does not
		/// provide IConnectionPointContainer.
		/// </summary>
		public _ISTIEventsEvents_EventProvider(object container)
		{
			this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
		}

		/// <summary>
		/// Releases the event sinks now, then stops the garbage collector from finalizing this
		/// instance.
		/// </summary>
		public void Dispose()
		{
			// ReleaseEventSinks runs before SuppressFinalize, so if it throws, finalization stays
			// enabled for this instance.
			ReleaseEventSinks();
			GC.SuppressFinalize(this);
		}
	}
}
