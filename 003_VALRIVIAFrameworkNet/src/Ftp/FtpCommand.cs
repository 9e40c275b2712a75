namespace VALRIVIA.Framework.Net.Ftp
{
	/// <summary>
	/// FTP commands (RFC 959) that <see cref="FtpClient.Invoke(FtpCommand, string, bool)"/> and
	/// <see cref="FtpRequest"/> send. Several names stand for one command.
	/// </summary>
	public enum FtpCommand
	{
		/// <summary>CWD: change the working directory.</summary>
		ChangeDirectory = 0,
		/// <summary>Another name of <see cref="ChangeDirectory"/>.</summary>
		ChangeDir = ChangeDirectory,
		/// <summary>Another name of <see cref="ChangeDirectory"/>.</summary>
		CWD = ChangeDirectory,
		/// <summary>DELE: delete a file.</summary>
		DeleteFile = 1,
		/// <summary>LIST: long listing of a directory, over a data connection.</summary>
		List = 2,
		/// <summary>NLST: name listing of a directory, over a data connection.</summary>
		NameList = 3,
		/// <summary>MKD: make a directory.</summary>
		MakeDirectory = 4,
		/// <summary>Another name of <see cref="MakeDirectory"/>.</summary>
		Mkd = MakeDirectory,
		/// <summary>RMD: remove an empty directory.</summary>
		RemoveDirectory = 5,
		/// <summary>Another name of <see cref="RemoveDirectory"/>.</summary>
		RemoveDir = RemoveDirectory,
		/// <summary>SYST: ask for the system type.</summary>
		System = 6,
		/// <summary>USER: send the user name.</summary>
		User = 7,
		/// <summary>PASS: send the password.</summary>
		Password = 8,
		/// <summary>QUIT: end the session.</summary>
		Quit = 9,
		/// <summary>TYPE: set the representation type.</summary>
		Type = 10,
		/// <summary>PASV: ask the server to listen for a data connection.</summary>
		Passive = 11,
		/// <summary>RETR: send a file over a data connection.</summary>
		Retrieve = 12,
		/// <summary>STOR: store a file sent over a data connection.</summary>
		Store = 13,
	}
}
