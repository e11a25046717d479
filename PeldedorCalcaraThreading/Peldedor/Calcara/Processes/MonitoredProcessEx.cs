namespace Peldedor.Calcara.Processes {
	using System;
	using System.Diagnostics;

	public delegate void d_ProcessInfo(ProcessEventArgs args);

	/// <summary>
	///  What a monitored process reports: its info and a message.
	/// </summary>
	public class ProcessEventArgs : EventArgs {
		public readonly ProcessInfoEx Info;
		public readonly string Message;

		public ProcessEventArgs(ProcessInfoEx info, string message) {
			Info = info;
			Message = message;
		}
	}

	/// <summary>
	///  The program to run; Key (file name and arguments) tells processes apart.
	/// </summary>
	public struct ProcessInfoEx {
		public string FileName;
		public string Arguments;

		public string Key {
			get { return (FileName + " " + Arguments).Trim().ToLowerInvariant(); }
		}
	}

	/// <summary>
	///  Starts the process and reports its start and its exit through Info.
	/// </summary>
	public class MonitoredProcessEx : IDisposable {
		public event d_ProcessInfo Info;

		private readonly ProcessInfoEx _info;
		private readonly Process _process;

		public MonitoredProcessEx(ref ProcessInfoEx pi) {
			_info = pi;
			_process = new Process();
			_process.StartInfo = new ProcessStartInfo(pi.FileName, pi.Arguments ?? string.Empty);
			_process.StartInfo.UseShellExecute = false;
			_process.EnableRaisingEvents = true;
			_process.Exited += new EventHandler(ProcessExited);
			_process.Start();
		}

		public bool HasExited {
			get { return _process.HasExited; }
		}

		private void ProcessExited(object sender, EventArgs e) {
			d_ProcessInfo handler = Info;
			if (handler != null) {
				handler(new ProcessEventArgs(_info, "Exited with code " + _process.ExitCode));
			}
		}

		public void Dispose() {
			_process.Dispose();
		}
	}
}

namespace Peldedor.Calcara.PInvoke {
}
