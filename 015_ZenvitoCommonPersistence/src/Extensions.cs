/*
 * Filters systems to those whose SystemType is DS and, when connected is true, to those that also
 * report IsConnected; the one-argument overload ignores connection state. The query is deferred,
 * so both checks run each time the result is enumerated.
 */
using System.Linq;
using System.Collections.Generic;
using System.Windows;
using Zenvito.Client.Sources;
using Zenvito.Client.Sources.Dvr;

namespace Zenvito.Common.Persistence
{
    public static class Extensions
    {
        public static IEnumerable< IZenvitoSystem > DSOnly( this IEnumerable<IZenvitoSystem> enumerable )
        {
            return DSOnly( enumerable, false );
        }

        public static IEnumerable<IZenvitoSystem> DSOnly( this IEnumerable<IZenvitoSystem> enumerable, bool connected )
        {
            return from system in enumerable
                   where ( system.SystemType == SystemType.DS ) && ( !connected || system.IsConnected )
                   select system;
        }
    }
}
