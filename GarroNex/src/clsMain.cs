using System;
using System.Reflection;
using Microsoft.VisualBasic.ApplicationServices;
using System.Windows.Forms;


namespace GarroNex
{
	public class clsMain
	{
		//Logging only
		private static readonly log4net.ILog
							 log = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);


		[STAThread]
		private static void Main(string[] args)
		{
			Application.EnableVisualStyles();
			//native controls work better for ctl text & proper print output of text.
			Application.SetCompatibleTextRenderingDefault(false);
			// Run blocks until the application exits.
			try
			{
				MyApp App = new MyApp();
				App.Run(args);
			}
			catch (NullReferenceException)
			{
				//do nothing, fires on exit of wizard app regardless
			}
			catch (ObjectDisposedException)
			{
				//do nothing, as above
			}
		}
		public class MyApp : WindowsFormsApplicationBase
		{
			// The program signs its users in itself (Form1.Login through AyaBizUtils.Login): the
			// framework's default, Windows authentication, would put the OS account on the thread as
			// an authenticated principal that Login then takes for a signed-in user of its own.
			public MyApp() : base(AuthenticationMode.ApplicationDefined)
			{
			}

			protected override void OnCreateMainForm()
			{
				this.MainForm = new Form1();
			}

			protected override void OnCreateSplashScreen()
			{
				// Milliseconds; the splash stays at least three seconds even if startup finishes
				// sooner.
				this.MinimumSplashScreenDisplayTime = 3000;
				this.SplashScreen = new Splish();
			}
		}
	}
}
