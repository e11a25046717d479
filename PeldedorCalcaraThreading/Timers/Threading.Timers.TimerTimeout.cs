/*
 * Polled timeout measured against Environment.TickCount. Start records the start tick and resets
 * state, and every read of the remaining, elapsed or timeout properties recomputes them through
 * Calc. Nothing fires on its own: callers check Timeout, which reads false while disabled, and may
 * force it to true.
 */
using System;
using System.Threading;

namespace Peldedor.Calcara.Threading.Timers
{
	public class TimerTimeout
	{
		const double _def_dinterval = 10;
		double _dMSecsElapsed, _dStart, _dInterval, _dMsecsRemaining;
		bool _benabled, _bTimeout, _bForceTimeout;

		public object Tag;

		public TimerTimeout()
		{
			_dInterval = _def_dinterval;
			_benabled = false;
		}

		public void SetEx(double msecsInterval, bool enabled)
		{
			if (enabled)
			{
				Start(msecsInterval);
			}
			else
			{
				Interval = msecsInterval;
				_benabled = false;
			}
		}

		public void Start()
		{
			Start(_dInterval);
		}

		public void Start(double MsecsInterval)
		{
			_dStart = System.Environment.TickCount;
			Interval = MsecsInterval;
			_dMsecsRemaining = _dInterval;
			_dMSecsElapsed = 0;
			_bTimeout = false;
			_bForceTimeout = false;
			_benabled = true;
		}

		public bool Enabled { get { return _benabled; } set { _benabled = value; } }
		/// <summary>
		/// Values at or below zero, or above 6e6 ms (100 minutes), fall back to the 10 ms default.
		/// </summary>
		public double Interval { get { return _dInterval; } set { if ((value <= 0) || (value > 6e6)) _dInterval = _def_dinterval; else _dInterval = value; } }
		public double MSecsRemaining { get { Calc(); return _dMsecsRemaining; } }
		public double MSecsElapsed { get { Calc(); return _dMSecsElapsed; } }
		public bool Timeout
		{
			get { if (!_benabled) return false; Calc(); return _bTimeout; }
			set { if (value) { _bForceTimeout = true; _bTimeout = true; } }
		}

		private void Calc()
		{
			double tc = System.Environment.TickCount;

			if (tc < _dStart)
			{
				// TickCount wrapped around to Int32.MinValue after about 25 days of uptime
				_dMSecsElapsed = Int32.MaxValue - _dStart + (tc - Int32.MinValue) + 1;
			}
			else
			{
				_dMSecsElapsed = tc - _dStart;
			}

			bool btemp = (_dMSecsElapsed >= _dInterval);
			_dMsecsRemaining = _dInterval - _dMSecsElapsed;
			if (_dMsecsRemaining < 0)
				_dMsecsRemaining = 0;

			// A forced timeout stays true until the next Start clears it.
			_bTimeout = btemp || _bForceTimeout;
		}
	}
}
