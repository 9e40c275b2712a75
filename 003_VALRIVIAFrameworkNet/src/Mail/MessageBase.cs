/*
 * Abstract base that holds state for one message. Complete, Delete and Tag can be set by callers,
 * while Uid, Id, Size, Message, Stream and Exception are read-only. Connected, UseMemoryStreams,
 * Delete, Message and Stream are virtual so subclasses can supply their own values.
 */
using System;
using System.IO;

namespace VALRIVIA.Framework.Net.Mail
{
	public abstract class MessageBase
	{
		private bool _connected = false;
		protected virtual bool Connected { get { return _connected; } }

		private bool _complete;
		public bool Complete
		{
			get { return _complete; }
			set { _complete = value; }
		}

		private bool _delete;
		public virtual bool Delete 
		{
			get { return _delete; }
			set { _delete = value; }
		}

		private string _uid = null;
		public string Uid { get { return _uid; } }

		private string _id;
		public string Id { get { return _id; } }

		private long _size;
		public long Size { get { return _size; } }

		private MessageStream _message;
		public virtual MessageStream Message { get { return _message; } }

		private Stream _stream;
		public virtual Stream Stream { get { return _stream; } }

		private bool _useMemoryStreams;
		protected virtual bool UseMemoryStreams { get { return _useMemoryStreams; } }

		private object _tag;
		public object Tag
		{
			get { return _tag; } 
			set { _tag = value; }
		}

		private Exception _exception;
		public Exception Exception { get { return _exception; } }

		/// <summary>
		/// Protected, so only derived classes can create instances.
		/// </summary>
		protected MessageBase()
		{
		}
	}
}
