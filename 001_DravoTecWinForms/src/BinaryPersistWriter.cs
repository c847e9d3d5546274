/*
 * Writes an object graph to a stream as a positional binary format in which values appear in call
 * order and field names are never stored. Start writes a header and remembers the root object's
 * assembly. The root's persistable objects then call back through the IPersistBase Serialize
 * overloads, each appending raw values. One ObjectIDGenerator hands out ids for objects, types and
 * assemblies, so a repeated reference writes only its id and no body. The flag-based
 * SerializeObject picks a tag byte per kind of object, while the typed SerializeObject and
 * SerializeArray dispatch on TypeCode and can recurse into each other.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using System.IO;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Reflection;
using System.Reflection.Emit;
using System.Runtime.Serialization;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
    internal sealed class BinaryPersistWriter : PersistenceBase, IPersistBase
    {

        /// <summary>
        /// Sink for every value; because names are ignored, a reader has to consume fields in
        /// exactly the order they are written here.
        /// </summary>
        private BinaryWriter writer;
        /// <summary>
        /// Shared by objects, types and assemblies; ObjectIDGenerator ids start at 1, which leaves
        /// 0 free to stand for a null reference.
        /// </summary>
        private ObjectIDGenerator oids;
        /// <summary>
        /// Set by Start; a type from this assembly later gets an empty assembly string instead of a
        /// full one.
        /// </summary>
        private Assembly targetAssembly;

        #region Construction
        public BinaryPersistWriter( Stream stream )
        {
            this.writer = new BinaryWriter( stream );
            this.oids = new ObjectIDGenerator();

            // Every writer turns this flag on, so GetAssemblyString passes true to the formatter
            // unless m_flags is changed afterwards.
            m_flags |= PersFlags.SimpleTypeNames;
        }
        #endregion

        private string GetAssemblyString( Assembly assembly )
        {
            return AssemblyNameFormatter.GetAssemblyString( assembly, ( m_flags & PersFlags.SimpleTypeNames ) != 0 );
        }

        #region ISerializer Members

        /// <summary>
        /// Scalar overloads write only the raw value and always return true; name and def are
        /// ignored, so a value equal to its default is still written.
        /// </summary>
        public bool Serialize( string name, ref bool v, bool def )
        {
            this.writer.Write( v );
            return true;
        }
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize( string name, ref int v, int def )
        {
            this.writer.Write( v );
            return true;
        }
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize( string name, ref short v, short def )
        {
            this.writer.Write( v );
            return true;
        }
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize( string name, ref double v, double def )
        {
            this.writer.Write( v );
            return true;
        }
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize( string name, ref float v, float def )
        {
            this.writer.Write( v );
            return true;
        }

        /// <summary>
        /// A null string writes the single byte 1; otherwise byte 0 is followed by BinaryWriter's
        /// length-prefixed string, e.g. "ab" becomes 0, 2, 'a', 'b'.
        /// </summary>
        public bool Serialize( string name, ref string v )
        {
            byte isNull = 0;
            if( v == null )
            {
                isNull = 1;
            }
            this.writer.Write( isNull );
            if( isNull == 0 )
            {
                this.writer.Write( v );
            }
            return true;
        }

        
        /// <summary>
        /// Layout: two bytes of 1, then a short code where -2 means empty, -1 means four ARGB bytes
        /// follow, and any other value is the KnownColor of a system color. A named non-system
        /// color such as Color.Red takes the ARGB branch.
        /// </summary>
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize( string name, ref Color v )
        {
            this.writer.Write( (byte)1 );
            this.writer.Write( (byte)1 );

            if( v.IsEmpty )
            {
                this.writer.Write( (short)-2 );
            }
            else if( v.IsSystemColor )
            {
                this.writer.Write( (short)v.ToKnownColor() );
            }
            else
            {
                this.writer.Write( (short)-1 );
                this.writer.Write( v.A );
                this.writer.Write( v.R );
                this.writer.Write( v.G );
                this.writer.Write( v.B );
            }
            return true;
        }

        /// <summary>
        /// X then Y, each as a 4-byte int.
        /// </summary>
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize( string name, ref Point v )
        {
            this.writer.Write( v.X );
            this.writer.Write( v.Y );
            return true;
        }

        /// <summary>
        /// An image is written as an int byte count followed by its encoded bytes; a null image
        /// writes just a count of 0.
        /// </summary>
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize( string name, ref System.Drawing.Image v )
        {
            if( v != null )
            {
                using( MemoryStream ms = new MemoryStream() )
                {
                    try
                    {
                        // When the image can't be saved in its own raw format, both argument
                        // errors and COM errors from GDI+ lead to a retry as PNG into the same
                        // stream.
                        v.Save( ms, v.RawFormat );
                    }
                    catch( ArgumentException )
                    {
                        v.Save( ms, System.Drawing.Imaging.ImageFormat.Png );
                    }
                    catch( System.Runtime.InteropServices.COMException )
                    {
                        v.Save( ms, System.Drawing.Imaging.ImageFormat.Png );
                    }

                    byte[] buf = ms.ToArray();
                    this.writer.Write( buf.Length );
                    this.writer.Write( buf );
                }
            }
            else
            {
                this.writer.Write( 0 );
            }
            return true;
        }

        /// <summary>
        /// The font's reference id is written first; only on the first sight of this font do
        /// culture, family name, size in points and style follow, so a repeated font costs just its
        /// id.
        /// </summary>
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize( string name, ref System.Drawing.Font v )
        {
            if( Serialize( (object) v ) )
            {
                FontStyle style = v.Style;
                string familyName = v.Name;
                // The culture slot is always written as the constant 1.
                int culture = (int) 1;
                float size = v.SizeInPoints;

                ( (DravoTec.WinForms.Internal.IPersistBase) this ).Serialize( name, ref culture, 1 );
                Serialize( name, ref familyName );
                ( (DravoTec.WinForms.Internal.IPersistBase) this ).Serialize( name, ref size, 8.0f );
                // Style goes through the enum overload, so it is written as an Int32, FontStyle's
                // underlying type being int.
                Serialize( name, style, FontStyle.Regular );
            }
            return true;
        }
        #endregion

        System.Enum IPersistBase.Serialize( string name, System.Enum v, System.Enum def )
        {
            return this.Serialize( name, v, def );
        }
        /// <summary>
        /// Enums backed by int are written as 4 bytes, and every other underlying type as 8 bytes;
        /// e.g. FontStyle.Bold writes Int32 1, while a byte-backed enum still writes an Int64.
        /// </summary>
        public System.Enum Serialize( string name, System.Enum v, System.Enum def )
        {
            if( System.Enum.GetUnderlyingType( v.GetType() ) == typeof( int ) )
            {
                this.writer.Write( System.Convert.ToInt32( v, this.Culture ) );
            }
            else
            {
                this.writer.Write( System.Convert.ToInt64( v, this.Culture ) );
            }
            return v;
        }
        /// <summary>
        /// A non-null typeName only adds the Polymorphic flag, which stops SerializeType from
        /// writing type details; the typeName text itself is never stored.
        /// </summary>
        public object Serialize( string name, object o, string typeName, ObjFlags flags )
        {
            if( Serialize( o ) )
            {
                if( typeName != null )
                {
                    flags |= ObjFlags.Polymorphic;
                }
                this.SerializeObject( o, flags );
            }
            return o;
        }
        /// <summary>
        /// Header order: label chars with no length prefix (so the reader must already know its
        /// length), a zero ushort, a zero int, the root's assembly string, then its namespace.
        /// </summary>
        public bool Start( object sootObj, string label, PersFlags flags )
        {
            this.writer.Write( label.ToCharArray() );

            ushort magicNumber = (ushort) 0;
            int headersInfo = 0;
            this.writer.Write( magicNumber );
            this.writer.Write( headersInfo );


            Type targetType = sootObj.GetType();
            this.targetAssembly = targetType.Assembly;

            string depString = GetAssemblyString( this.targetAssembly );
            this.writer.Write( depString );
            string ns = targetType.Namespace;

            // Types in the global namespace report a null namespace, which
            // BinaryWriter.Write(string) would reject, so it is replaced with an empty string.
            if( ns == null )
            {
                ns = string.Empty;
            }
            this.writer.Write( ns );

            return true;
        }

        /// <summary>
        /// Only flushes; the BinaryWriter isn't disposed, so the underlying stream stays open for
        /// the caller.
        /// </summary>
        public void Dispose()
        {
            this.writer.Flush();
        }

        public bool CanSerialize( string name )
        {
            return true;
        }

        /// <summary>
        /// Returns true only when the caller still has to write the object's body: null writes id 0
        /// and returns false, and an object seen before writes its old id and returns false.
        /// </summary>
        private bool Serialize( object v )
        {
            if( null == v )
            {
                // Null reference.
                this.writer.Write( (long) 0 );
                return false;
            }
            else
            {
                bool firstTime;
                long id = this.oids.GetId( v, out firstTime );

                this.writer.Write( id );

                return firstTime;
            }
        }

        /// <summary>
        /// Writes the type id and a bool saying whether details follow. On first sight with
        /// details, it writes the assembly id and, for a new assembly, its string (empty for the
        /// target assembly), then the namespace and the rest of the full name.
        /// </summary>
        private bool SerializeType( Type type, out long id, ObjFlags flags )
        {
            bool firstTime;
            id = this.oids.GetId( type, out firstTime );
            this.writer.Write( id );

            if( id == 0 )
            {
                return true;
            }

            // The bool is written even when false, so a reader can tell Polymorphic entries apart
            // from ones carrying details.
            bool writeTypeInfo = ( flags & ObjFlags.Polymorphic ) == 0;
            this.writer.Write( writeTypeInfo );

            if( firstTime && writeTypeInfo )
            {
                Assembly assembly = type.Assembly;
                bool newAssembly;
                long assemblyId = this.oids.GetId( assembly, out newAssembly );
                this.writer.Write( assemblyId );

                if( newAssembly )
                {
                    if( assembly != this.targetAssembly )
                    {
                        this.writer.Write( this.GetAssemblyString( assembly ) );
                    }
                    else
                    {
                        this.writer.Write( string.Empty );
                    }
                }

                string ns = type.Namespace ?? string.Empty;
                this.writer.Write( ns );
                // FullName begins with the namespace, so removing it leaves the remainder with its
                // leading dot, e.g. "A.B.C" in "A.B" gives ".C". A type outside any namespace uses
                // an empty namespace and keeps its whole name.
                string typeName = type.FullName.Substring( ns.Length );
                this.writer.Write( typeName );
            }

            return firstTime;
        }

        /// <summary>
        /// Passes no flags, so details are written whenever the type is new.
        /// </summary>
        private bool SerializeType( Type type )
        {
            long id;
            return SerializeType( type, out id, 0 );
        }

        /// <summary>
        /// Layout: hasElementType bool, element TypeCode as a short (plus a type entry for Object
        /// elements), rank, length, then the elements.
        /// </summary>
        private void SerializeArray( Type type, object o )
        {
            Array array = (Array)o;
            bool hasElementType = type.HasElementType;
            this.writer.Write( hasElementType );

            Type arrayType;
            TypeCode typeCode;
            if( hasElementType )
            {
                arrayType = type.GetElementType( );
                typeCode = Type.GetTypeCode( arrayType );
                this.writer.Write( (short)typeCode );

                // write out the type information
                if( typeCode == TypeCode.Object )
                {
                    SerializeType( arrayType );
                }
            }
            else
            {
                arrayType = null;
                typeCode = TypeCode.Object;
            }

            // Rank is always written as 1, and only the length of dimension 0 follows.
            int rank = 1;
            this.writer.Write( rank );

            int length = array.GetLength( 0 );
            this.writer.Write( length );

            // int and double arrays are written as raw values with no per-element prefix; every
            // other array goes element by element through the typed SerializeObject.
            switch( typeCode )
            {
                case TypeCode.Int32:
                    int[] intValues = (int[])o;
                    for( int index = 0; index < length; index++ )
                    {
                        this.writer.Write( intValues[index] );
                    }
                    break;

                case TypeCode.Double:
                    double[] doubleValues = (double[])o;
                    for( int index = 0; index < length; index++ )
                    {
                        this.writer.Write( doubleValues[index] );
                    }
                    break;

                default:
                    var enumerator = array.GetEnumerator();
                    while( enumerator.MoveNext() )
                    {
                        object value = enumerator.Current;
                        // Elements are typed by the declared element type, not their runtime type,
                        // so each element of an object[] takes the Object branch. When the element
                        // type is known, each element gets its own TypeCode prefix.
                        SerializeObject( value, arrayType, null, hasElementType );
                    }
                    break;
            }
        }

        /// <summary>
        /// Layout: the item TypeCode as a short, then for each item a marker byte 1, an optional
        /// index array and the value, then a closing byte 0.
        /// </summary>
        private void SerializeList( Type type, object o )
        {
            System.Collections.IEnumerable enumerable = o as System.Collections.IEnumerable;
            IListPersist listSupporter = o as IListPersist;
            if( enumerable == null )
            {
                return;
            }
            // Looks for an Item indexer taking an int; without one, items are typed by their
            // runtime types and the written code is Object.
            PropertyInfo indexer = type.GetProperty( "Item", new Type[] { typeof( int ) } );
            Type itemType;
            TypeCode itemTypeCode;
            if( indexer != null )
            {
                itemType = indexer.PropertyType;
                itemTypeCode = Type.GetTypeCode( itemType );
            }
            else
            {
                itemType = null;
                itemTypeCode = TypeCode.Object;
            }
            this.writer.Write( (short)itemTypeCode );

            foreach( object item in enumerable )
            {
                this.writer.Write( (byte)1 ); // if has data
                object value = item;
                bool writeValue = true;
                if( listSupporter != null )
                {
                    int[] indexes;
                    // The list turns each enumerated item into an index array and the value to
                    // store. The indexes go out as an intrinsic array with an id first, and a null
                    // index array means the value is skipped, leaving only the marker and id 0.
                    listSupporter.EnumeratedItemToIndex( item, out indexes, out value );

                    Serialize( null, indexes, null, ObjFlags.Intrinsic );

                    if( indexes == null )
                    {
                        writeValue = false;
                    }
                }
                if( writeValue )
                {
                    SerializeObject( value, itemType, null, false );
                }
            }
            this.writer.Write( (byte)0 );
        }

        /// <summary>
        /// Tag bytes: 2 collection (type, then list), 4 intrinsic array, 0 persistable object
        /// (type, then its own fields), 3 collection that isn't persistable, 5 anything else. A
        /// persistable collection writes 2, its list, then 0 with its fields.
        /// </summary>
        private void SerializeObject( object o, ObjFlags flags )
        {
            bool typeWritten = false;
            Type type = o.GetType();
            long streamID;

            if( ( flags & ObjFlags.Collection ) != 0 )
            {
                this.writer.Write( (byte)2 );
                this.SerializeType( type, out streamID, flags );
                typeWritten = true;
                this.SerializeList( type, o );
            }

            if( ( flags & ObjFlags.Intrinsic ) != 0 )
            {
                this.writer.Write( (byte)4 );
                this.SerializeArray( type, o );
                return;
            }

            IPersistable persistableObject = o as IPersistable;
            if( persistableObject != null )
            {
                this.writer.Write( (byte)0 );
                // Keeps the type from being written twice when a collection is also persistable.
                if( !typeWritten )
                {
                    this.SerializeType( type, out streamID, flags );
                }
                // Hands this writer to the object, which writes its own fields back through the
                // Serialize overloads above.
                persistableObject.Serialize( true, this );
                return;
            }

            if( ( flags & ObjFlags.Collection ) != 0 )
            {
                this.writer.Write( (byte)3 );
            }
            else
            {
                this.writer.Write( (byte)5 );
            }
        }

        /// <summary>
        /// The TypeCode comes from the declared type, or from the runtime type when none is given.
        /// A null value yields Empty and writes nothing beyond the optional TypeCode prefix, which
        /// is added only for array elements.
        /// </summary>
        private void SerializeObject( object o, Type type, string propertyName, bool isArray )
        {
            TypeCode typeCode;
            if( o == null )
            {
                typeCode = TypeCode.Empty;
            }
            else
            {
                if( type == null )
                {
                    type = o.GetType();
                }
                typeCode = Type.GetTypeCode( type );
            }

            if( isArray )
            {
                this.writer.Write( (short)typeCode );
            }

            switch( typeCode )
            {
                case TypeCode.Boolean:
                    this.writer.Write( (bool)o );
                    break;

                case TypeCode.Byte:
                    this.writer.Write( (byte)o );
                    break;

                case TypeCode.Char:
                    this.writer.Write( (char)o );
                    break;

                case TypeCode.DBNull:
                    break;

                case TypeCode.DateTime:
                    System.DateTime dt = (System.DateTime) o;
                    this.writer.Write( ChartUtil.FromSDateTime( dt ) );
                    break;

                case TypeCode.Decimal:
                    this.writer.Write( (decimal)o );
                    break;

                case TypeCode.Double:
                    this.writer.Write( (double)o );
                    break;

                case TypeCode.Empty:
                    break;

                case TypeCode.Int16:
                    this.writer.Write( (short)o );
                    break;

                case TypeCode.Int32:
                    this.writer.Write( (int)o );
                    break;

                case TypeCode.Int64:
                    this.writer.Write( (long)o );
                    break;

                // Subtags: 0 enum, 1 Color or other struct, 4 Point, 3 array, 2 reference object
                // written with an id.
                case TypeCode.Object:
                    if( type.IsEnum )
                    {
                        this.writer.Write( (byte)0 );
                        SerializeType( type );
                        // Recurses with the underlying integer type. Because isArray is passed on,
                        // an enum array element gets a second TypeCode prefix after the Object
                        // one.
                        SerializeObject( o, System.Enum.GetUnderlyingType( type ), propertyName, isArray );
                    }
                    else if( type.IsValueType )
                    {
                        if( o is System.Drawing.Color )
                        {
                            System.Drawing.Color color = (System.Drawing.Color) o;
                            this.writer.Write( (byte)1 );
                            ((DravoTec.WinForms.Internal.IPersistBase)this).Serialize( propertyName, ref color );
                        }
                        else if( o is System.Drawing.Point )
                        {
                            System.Drawing.Point p = (System.Drawing.Point) o;
                            this.writer.Write( (byte)4 );
                            this.writer.Write( p.X );
                            this.writer.Write( p.Y );
                        }
                        else
                        {
                            // Other structs share subtag 1 with Color. They then go to the
                            // flag-based SerializeObject with no flags, which writes no id and,
                            // for a non-persistable struct, just tag 5.
                            this.writer.Write( (byte)1 );
                            SerializeObject( o, 0 );
                        }
                    }
                    else if( type.IsArray )
                    {
                        this.writer.Write( (byte)3 );
                        SerializeArray( type, o );
                    }
                    else
                    {
                        this.writer.Write( (byte)2 );
                        // Reference objects go through the id path, so a repeated reference writes
                        // only its id.
                        Serialize( propertyName, o, null, 0 );
                    }
                    break;

                case TypeCode.SByte:
                    this.writer.Write( (sbyte)o );
                    break;

                case TypeCode.Single:
                    this.writer.Write( (float)o );
                    break;

                case TypeCode.String:
                    this.writer.Write( (string) o );
                    break;

                case TypeCode.UInt16:
                    this.writer.Write( (ushort)o );
                    break;

                case TypeCode.UInt32:
                    this.writer.Write( (uint)o );
                    break;

                case TypeCode.UInt64:
                    this.writer.Write( (ulong)o );
                    break;

                default:
                    break;
            }
        }
    }

}
