using System;
using System.Diagnostics;
using System.Threading;

namespace bradavel.foundation.threading
{
    /// <summary>
    /// Runs a method on a background thread, once or every input_Interval milliseconds until
    /// input_StopThread is set.
    /// </summary>
    public class clsThreading
    {
        public delegate void input_DelegateVoid();

        /// <summary>
        /// Milliseconds between two runs when input_WithInterval is set.
        /// </summary>
        public int input_Interval = 1000;

        public bool input_WithInterval = false;

        /// <summary>
        /// Ends the interval loop after the current run (and its wait).
        /// </summary>
        public volatile bool input_StopThread = false;

        public string input_ThreadName = "";

        public ThreadPriority input_ThreadPriority = ThreadPriority.Normal;

        /// <summary>
        /// "ALL" for every processor, otherwise the number of the processor (1 = the first) the
        /// thread is bound to when input_WithProcessorAffinity is set.
        /// </summary>
        public string input_ProcessorAffinityString = "ALL";

        public bool input_WithProcessorAffinity = false;

        private input_DelegateVoid private_Delegate;

        public clsThreading()
        {
        }

        /// <summary>
        /// Starts _Delegate at once, every _Interval milliseconds when _WithInterval is set.
        /// </summary>
        public clsThreading(bool _WithInterval, int _Interval, input_DelegateVoid _Delegate)
        {
            input_WithInterval = _WithInterval;
            input_Interval = _Interval;
            StartThread(_Delegate);
        }

        public clsThreading(bool _WithInterval, int _Interval, string _ThreadName, input_DelegateVoid _Delegate)
        {
            input_WithInterval = _WithInterval;
            input_Interval = _Interval;
            input_ThreadName = _ThreadName;
            StartThread(_Delegate);
        }

        /// <summary>
        /// Starts _Delegate on a new background thread with the inputs set before.
        /// </summary>
        public void StartThread(input_DelegateVoid _Delegate)
        {
            private_Delegate = _Delegate;
            input_StopThread = false;

            Thread _Thread = new Thread(new ThreadStart(Run));
            _Thread.IsBackground = true;
            _Thread.Priority = input_ThreadPriority;
            if (input_ThreadName != "")
            {
                _Thread.Name = input_ThreadName;
            }
            _Thread.Start();
        }

        private void Run()
        {
            SetProcessorAffinity();

            do
            {
                private_Delegate();

                if (input_WithInterval && !input_StopThread)
                {
                    Thread.Sleep(input_Interval);
                }
            }
            while (input_WithInterval && !input_StopThread);
        }

        private void SetProcessorAffinity()
        {
            int _Processor;
            if (!input_WithProcessorAffinity || !int.TryParse(input_ProcessorAffinityString, out _Processor) || _Processor < 1 || _Processor > Environment.ProcessorCount)
            {
                return;
            }

            try
            {
                // The managed thread has to stay on its operating system thread for the affinity
                // to mean anything.
                Thread.BeginThreadAffinity();
#pragma warning disable 618
                int _ThreadId = AppDomain.GetCurrentThreadId();
#pragma warning restore 618
                foreach (ProcessThread _ProcessThread in Process.GetCurrentProcess().Threads)
                {
                    if (_ProcessThread.Id == _ThreadId)
                    {
                        _ProcessThread.ProcessorAffinity = new IntPtr(1L << (_Processor - 1));
                    }
                }
            }
            catch (Exception)
            {
                // Not every platform lets a thread be bound to a processor; it then runs on any.
            }
        }
    }
}
