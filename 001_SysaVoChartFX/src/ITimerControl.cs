/*
 * A disposable timer that can be started and stopped; stopping takes a next interval and a flag
 * for whether to dispose.
 */
using System;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace SysaVo.ChartFX
{
	internal interface ITimerControl : IDisposable
	{
		void StartTimer();

		void StopTimer(int nextInterval, bool dispose);
	}
}
