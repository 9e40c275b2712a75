/*
 * Checks that script entities survive XML serialization and that the script controller hands its
 * ActionExecuted event to the object set as DebuggingObject. Recorder stands in for that object,
 * storing the delegate and arguments it is given.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Xml.Serialization;
using VALRIVIA.Framework.Net;
using VALRIVIA.Framework.Net.Scripts;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	public class ScriptTests
	{
		[Fact]
		public void ScriptActionsRoundTripThroughXml()
		{
			ScriptEntity script = new ScriptEntity { Identifier = "upload" };
			script.ActionCollection.Add(new ActionEntity { Service = Service.Ping, Request = "ping", Retry = 2 });
			script.ActionCollection.Add(new ActionEntity { Service = Service.Ftp, Block = Block.Restore, Request = "put a b" });

			XmlSerializer serializer = new XmlSerializer(typeof(ScriptEntity));
			StringWriter xml = new StringWriter();
			serializer.Serialize(xml, script);
			// Enums are written by name.
			Assert.Contains("<Service>Ping</Service>", xml.ToString());
			ScriptEntity read = (ScriptEntity)serializer.Deserialize(new StringReader(xml.ToString()));

			Assert.Equal(2, read.ActionCollection.Count);
			Assert.Equal(Service.Ping, read.ActionCollection[0].Service);
			Assert.Equal(2, read.ActionCollection[0].Retry);
			// Block was never set on the first action and reads back as Block.None.
			Assert.Equal(Block.None, read.ActionCollection[0].Block);
			Assert.Equal(Block.Restore, read.ActionCollection[1].Block);
			Assert.Equal("put a b", read.ActionCollection[1].Request);
		}

		[Fact]
		public void DebuggingObjectGetsTheExecutedActionWithItsResponse()
		{
			Controller controller = new Controller();
			Recorder debugger = new Recorder();
			// An empty handler is enough, since the test only compares the delegate reference.
			ActionExecutionEventHandler executed = delegate { };
			controller.DebuggingObject = debugger;
			controller.ActionExecuted += executed;

			controller.Execute(new ActionEntity { Request = "ls" }, "ok");

			Assert.Same(executed, debugger.Method);
			// Argument 1 is the event arguments, whose DirectResponce holds the response passed to
			// Execute.
			Assert.Equal("ok", ((ActionExecutionEventArgs)debugger.Arguments[1]).DirectResponce);
		}

		private class Controller : ScriptController
		{
			public void Execute(ActionEntity action, string response)
			{
				// Forwards to OnActionExecuted, with null for the first and last arguments.
				OnActionExecuted(null, action, response, null);
			}
		}

		private class Recorder : ISynchronizeInvoke
		{
			public Delegate Method;
			public object[] Arguments;

			public bool InvokeRequired
			{
				// Returning true tells the caller to marshal through this object.
				get { return true; }
			}

			public IAsyncResult BeginInvoke(Delegate method, object[] args)
			{
				Method = method;
				Arguments = args;
				return null;
			}

			public object EndInvoke(IAsyncResult result)
			{
				return null;
			}

			public object Invoke(Delegate method, object[] args)
			{
				// Invoke records the same way, so the test holds whichever of the two the
				// controller uses.
				return BeginInvoke(method, args);
			}
		}
	}
}
