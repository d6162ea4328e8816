using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.ApplicationServices;
using Microsoft.VisualBasic.CompilerServices;

[StandardModule]
[HideModuleName]
[GeneratedCode("MyTemplate", "11.0.0.0")]
internal sealed class MyServices
{
	private static readonly InstanceProvider<MyComputer> computerProvider = new InstanceProvider<MyComputer>();

	private static readonly InstanceProvider<MyConsoleApplication> applicationProvider = new InstanceProvider<MyConsoleApplication>();

	private static readonly InstanceProvider<User> userProvider = new InstanceProvider<User>();

	private static readonly InstanceProvider<WebServiceHost> webServicesProvider = new InstanceProvider<WebServiceHost>();

	[HelpKeyword("My.Computer")]
	internal static MyComputer Computer
	{
		[DebuggerHidden]
		get
		{
			return computerProvider.GetInstance();
		}
	}

	[HelpKeyword("My.Application")]
	internal static MyConsoleApplication Application
	{
		[DebuggerHidden]
		get
		{
			return applicationProvider.GetInstance();
		}
	}

	[HelpKeyword("My.User")]
	internal static User User
	{
		[DebuggerHidden]
		get
		{
			return userProvider.GetInstance();
		}
	}

	[HelpKeyword("My.WebServices")]
	internal static WebServiceHost WebServices
	{
		[DebuggerHidden]
		get
		{
			return webServicesProvider.GetInstance();
		}
	}

	[EditorBrowsable(EditorBrowsableState.Never)]
	[MyGroupCollection("System.Web.Services.Protocols.SoapHttpClientProtocol", "Create__Instance__", "Dispose__Instance__", "")]
	internal sealed class WebServiceHost
	{
		[DebuggerHidden]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public WebServiceHost()
		{
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		[DebuggerHidden]
		public override bool Equals(object obj)
		{
			return base.Equals(RuntimeHelpers.GetObjectValue(obj));
		}

		[DebuggerHidden]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		[DebuggerHidden]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override string ToString()
		{
			return base.ToString();
		}
	}

	[ComVisible(false)]
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal sealed class InstanceProvider<T> where T : new()
	{
		[ThreadStatic]
		private static T instance;

		[EditorBrowsable(EditorBrowsableState.Never)]
		[DebuggerHidden]
		public InstanceProvider()
		{
		}

		[DebuggerHidden]
		internal T GetInstance()
		{
			if (instance == null)
			{
				instance = new T();
			}
			return instance;
		}
	}
}
