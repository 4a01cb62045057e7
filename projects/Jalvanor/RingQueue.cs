/*
 * Bounded FIFO built on Queue<T>. The serial layer uses it to pass commands, responses, sent
 * strings and status values between threads. The capacity given at construction (1024 by default)
 * is a hard limit: Enqueue throws when the queue is full, while EnqueueNoExecption drops the
 * oldest entry instead. Enqueue, Dequeue, Clear and Count lock a private object.
 */
using System;
using System.Collections.Generic;


namespace Jalvanor
{
    #region CRingQueue

    public class CRingQueue<T> : System.Collections.Generic.Queue<T>
    {
        object SyncRoot = new Object();
        int m_nCapacity;
        public CRingQueue()
            : base(1024)
        {
            m_nCapacity = 1024;
        }
        public CRingQueue(int capacity)
            : base(capacity)
        {
            m_nCapacity = capacity;
        }

        public void Enqueue(T element)
        {
            lock (SyncRoot)
            {
                // With capacity 25, the 26th Enqueue throws and the count stays at 25.
                if (base.Count >= m_nCapacity)
                {
                    throw new RingQueueOverflowException();
                }
                base.Enqueue(element);
            }
        }
        public void EnqueueNoExecption(T element)
        {
            lock (SyncRoot)
            {
                if (base.Count >= m_nCapacity)
                {
                    // The oldest entry is discarded so the new one fits, and the count stays at
                    // capacity.
                    T o = base.Dequeue();
                    base.Enqueue(element);
                    return;
                }
                base.Enqueue(element);
            }
        }

        public T Dequeue()
        {
            lock (SyncRoot)
            {
                // Throws InvalidOperationException when the queue is empty, as Queue<T> does.
                return base.Dequeue();
            }
        }

        public void Clear()
        {
            lock (SyncRoot)
            {
                base.Clear();
            }
        }

        public new int Count
        {
            get
            {
                lock (SyncRoot)
                {
                    return base.Count;
                }
            }
        }
    }

    #endregion

    #region CRingQueueException
    public class RingQueueOverflowException : System.Exception
    {
        public RingQueueOverflowException()
            : base()
        {

        }
    }
    #endregion
}
