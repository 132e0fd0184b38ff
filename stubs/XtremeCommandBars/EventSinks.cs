// Part of the stand-in for Codejock's CommandBars ActiveX (XtremeCommandBars.dll): the connection point
// through which a control's event sinks are advised, as an ActiveX control offers it to its host.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices.ComTypes;

namespace XtremeCommandBars
{
    internal sealed class EventSinks<T> : IConnectionPoint where T : class
    {
        private readonly IConnectionPointContainer owner;
        private readonly Dictionary<int, T> sinks = new Dictionary<int, T>();
        private int lastCookie;

        internal EventSinks(IConnectionPointContainer owner) { this.owner = owner; }

        /// <summary>This point when riid names the event interface T, else Nothing.</summary>
        internal IConnectionPoint Find(Guid riid) => riid == typeof(T).GUID ? this : null;

        /// <summary>Calls every advised sink.</summary>
        internal void Raise(Action<T> call)
        {
            foreach (T sink in sinks.Values.ToArray()) call(sink);
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            pdwCookie = ++lastCookie;
            sinks.Add(pdwCookie, (T)pUnkSink);
        }

        public void Unadvise(int dwCookie) => sinks.Remove(dwCookie);

        public void GetConnectionInterface(out Guid pIID) => pIID = typeof(T).GUID;

        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) => ppCPC = owner;

        public void EnumConnections(out IEnumConnections ppEnum) => throw new NotSupportedException();
    }
}
