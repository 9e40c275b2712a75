#region Using Directives

using System.Collections.Generic;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Sockets
{
  /// <summary>
  /// Icmp Class.
  /// </summary>
  public class Icmp
  {
    #region Attributes andProperties

    #region Local Attributes

    private byte _type;
    private byte _code;
    private ushort _checkSum;
    private ushort _id;
    private ushort _sequenceNumber;
    private byte[] _echoData;

    #endregion Local Attributes

    #region Public Properties

    /// <summary>
    /// Type Representative Property.
    /// </summary>
    public byte Type
    {
      get { return _type; }
      set { _type=value; }
    }
    /// <summary>
    /// Code Representative Property.
    /// </summary>
    public byte Code
    {
      get { return _code; }
      set { _code=value; }
    }
    /// <summary>
    /// CheckSum Representative Property.
    /// </summary>
    public ushort CheckSum
    {
      get { return _checkSum; }
      set { _checkSum=value; }
    }
    /// <summary>
    /// ID Representative Property.
    /// </summary>
    public ushort ID
    {
      get { return _id; }
      set { _id=value; }
    }
    /// <summary>
    /// SequenceNumber Representative Property.
    /// </summary>
    public ushort SequenceNumber
    {
      get { return _sequenceNumber; }
      set { _sequenceNumber=value; }
    }
    /// <summary>
    /// EchoData Representative Property.
    /// </summary>
    public byte[] EchoData
    {
      get { return _echoData; }
      set { _echoData=value; }
    }
    /// <summary>
    /// PacketSize Representative Property.
    /// </summary>
    public int PacketSize
    {
      get
      {
        int totalByte=0;
        byte[] _type=new byte[1]{ this._type };
        totalByte+=_type.Length;
        byte[] _code=new byte[1]{ this._code };
        totalByte+=_code.Length;
        byte[] _checkSum=System.BitConverter.GetBytes(this._checkSum);
        totalByte+=_checkSum.Length;
        byte[] _id=System.BitConverter.GetBytes(this._id);
        totalByte+=_id.Length;
        byte[] _sequenceNumber=System.BitConverter.GetBytes(this._sequenceNumber);
        totalByte+=_sequenceNumber.Length;

        if(_echoData!=null)
        {
          totalByte+=_echoData.Length;
          return totalByte;
        }

        return totalByte;
      }
    }

    #endregion Public Properties

    #endregion Attributes andProperties









    #region Public Methods

    /// <summary>
    /// Returns the CheckSum.
    /// </summary>
    /// <returns>
    /// An <see cref="UInt16" /> that represent the CheckSum.
    /// </returns>
    public ushort GetCheckSum()
    {
      byte[] buffer=ToByteArray();
      // The number of 16-bit words, rounded up. For 40 bytes this gives 20; an odd length is
      // padded with a zero byte.
      int size=System.Convert.ToInt32(System.Math.Ceiling(System.Convert.ToDouble(PacketSize)/2));
      System.Array.Resize(ref buffer,size*2);
      ushort[] usBuffer=new ushort[size];
      int offset=0;

      for(int index=0; index<=size-1; index++)
      {
        // BitConverter uses the machine's byte order; the ones-complement sum comes out the same,
        // so the result can be written back with BitConverter.
        usBuffer[index]=System.BitConverter.ToUInt16(buffer,offset);
        offset+=2;
      }

      return DecisionCheckSum(usBuffer,size);
    }
    /// <summary>
    /// Decoding the CheckSum.
    /// </summary>
    /// <param name="buffer">
    /// An <see cref="UInt16" /> that contains the check bytes.
    /// </param>
    /// <param name="size">
    /// An <see cref="Int32" /> that represent the buffer size.
    /// </param>
    /// <returns>
    /// An <see cref="UInt16" /> that represent the CheckSum.
    /// </returns>
    private ushort DecisionCheckSum(ushort[] buffer,int size)
    {
      int checkSum=0;
      int index=0;

      while(size>0)
      {
        checkSum+=System.Convert.ToInt32(buffer[index]);
        index++;
        size--;
      }

      // Carries above 16 bits are folded back in twice, because the first fold can carry again.
      checkSum=(checkSum>>16)+(checkSum&0xffff);
      checkSum+=(checkSum>>16);

      return (ushort)(~checkSum);
    }
    /// <summary>
    /// Converts <see cref="Icmp" /> to a byte array.
    /// </summary>
    /// <returns>
    /// An array of <see cref="Byte" />.
    /// </returns>
    public byte[] ToByteArray()
    {
      // Field layout is type, code, checksum, id, sequence, then echo data: 8 header bytes plus
      // the data.
      List<byte> list=new List<byte>();
      byte[] _type=new byte[1]{ this._type };
      list.AddRange(_type);
      byte[] _code=new byte[1]{ this._code };
      list.AddRange(_code);
      byte[] _checkSum=System.BitConverter.GetBytes(this._checkSum);
      list.AddRange(_checkSum);
      byte[] _id=System.BitConverter.GetBytes(this._id);
      list.AddRange(_id);
      byte[] _sequenceNumber=System.BitConverter.GetBytes(this._sequenceNumber);
      list.AddRange(_sequenceNumber);

      if(_echoData!=null)
      {
        byte[] data=new byte[0];
        System.Array.Resize(ref data,_echoData.Length);
        System.Array.Copy(_echoData,data,_echoData.Length);
        list.AddRange(data);

        return list.ToArray();
      }

      return list.ToArray();
    }

    #endregion Public Methods
  }
}
