// Stand-in for the runtime library of namespace Microsoft.InteropFormTools: the proxy base class
// through which a COM host reaches a .NET form, and the toolbox that My.InteropToolbox creates.
// Only the members that lorsadexFSA and its host example call.
using System;
using System.Windows.Forms;

namespace Microsoft.InteropFormTools
{
	// One instance is shared by the callers of My.InteropToolbox; they call none of its members.
	public class InteropToolbox
	{
	}

	// Holds the form of a COM-visible proxy class; the host shows the registered form.
	public class InteropFormProxyBase
	{
		private Form registered;

		protected Form FormInstance { get; set; }

		// Makes FormInstance the form that this proxy shows.
		protected void RegisterFormInstance()
		{
			registered = FormInstance;
		}

		// Forgets the registered form, before FormInstance is replaced.
		protected void UnregisterFormInstance()
		{
			registered = null;
		}

		// Shows the registered form modally; returns when it closes.
		public DialogResult ShowDialog()
		{
			if (registered == null)
				throw new InvalidOperationException("No form instance is registered.");
			return registered.ShowDialog();
		}
	}
}
