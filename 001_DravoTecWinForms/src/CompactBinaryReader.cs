/*
 * Supports reading a stream in which each single byte was stored as a 16-bit value. ObjectIdTable
 * maps stream ids back to already-read objects. CompactBinaryReader's byte reads consume two bytes
 * and keep the low byte, except while ReadString runs, when a flag switches them to plain reads.
 */
using System.IO;
using System.Collections.Generic;

namespace DravoTec.WinForms
{
    #region Id definitions

    /// <summary>
    /// Class that maps streaming ids to objects.
    /// </summary>
    internal sealed class ObjectIdTable
    {
        /// <summary>
        /// An id that is written again replaces the earlier object.
        /// </summary>
        private Dictionary<long, object> idList;

        #region Construction
        public ObjectIdTable()
        {
            this.idList = new Dictionary<long, object>();
        }
        #endregion

        /// <summary>
        /// Returns null for an id that was never set.
        /// </summary>
        public object GetObject( long id )
        {
            object result;
            this.idList.TryGetValue( id, out result );
            return result;
        }

        public void SetObject( object value, long id )
        {
            this.idList[ id ] = value;
        }
    }
    #endregion

    internal sealed class CompactBinaryReader : BinaryReader
    {
        public CompactBinaryReader( Stream stream )
            : base( stream )
        {
        }

        /// <summary>
        /// True only during ReadString; every other byte read consumes two bytes.
        /// </summary>
        private bool blockShortRead = false;
        public override byte ReadByte()
        {
            if( this.blockShortRead )
            {
                return base.ReadByte();
            }
            else
            {
                return (byte)base.ReadInt16();
            }
        }

        /// <summary>
        /// Outside strings, count bytes take 2 × count bytes of input, e.g. 3 bytes read six.
        /// </summary>
        public override byte[] ReadBytes(int count)
        {
            byte[] result;
            if( this.blockShortRead )
            {
                return base.ReadBytes(count);
            }
            else
            {
                result = new byte[count];
                for( int index = 0; index < count; index++ )
                {
                    result[ index ] = (byte)base.ReadInt16();
                }
            }
            return result;
        }

        /// <summary>
        /// The flag makes any byte reads made while reading a string plain single bytes.
        /// </summary>
        public override string ReadString()
        {
            this.blockShortRead = true;
            string result = base.ReadString();
            this.blockShortRead = false;
            return result;
        }
    }
}
