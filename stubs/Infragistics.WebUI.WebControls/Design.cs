// Stand-in for the outside Infragistics.WebUI.Design attributes that the web schedule controls
// of Infragistics.WebUI.WebSchedule carry; written from their callers (design-time metadata only).
using System;

namespace Infragistics.WebUI.Design
{
	[AttributeUsage(AttributeTargets.All, AllowMultiple = false, Inherited = true)]
	public sealed class ClientSideEventArgumentsAttribute : Attribute
	{
		private string arguments;
		public ClientSideEventArgumentsAttribute(string arguments) { this.arguments = arguments; }
		public string Arguments { get { return this.arguments; } }
	}

	[AttributeUsage(AttributeTargets.Class, AllowMultiple = false, Inherited = true)]
	public sealed class IntellisenseTargetNamespaceAttribute : Attribute
	{
		private string targetNamespace;
		public IntellisenseTargetNamespaceAttribute(string targetNamespace) { this.targetNamespace = targetNamespace; }
		public string TargetNamespace { get { return this.targetNamespace; } }
	}
}
