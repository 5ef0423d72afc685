// Stand-in for a COM object that raises events; there is no COM here. It is a managed
// connection point container: its connection points keep the advised sinks and raise an event
// on them by the event interface's DISPID, as IDispatch::Invoke would.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace ComObject
{
    public class ConnectionPointContainer : IConnectionPointContainer
    {
        const int CONNECT_E_NOCONNECTION = unchecked((int)0x80040200);
        readonly Dictionary<Guid, ConnectionPoint> _points = new Dictionary<Guid, ConnectionPoint>();

        // sourceInterfaces: the dispinterfaces this object raises events on.
        public ConnectionPointContainer(params Type[] sourceInterfaces)
        {
            foreach (Type sourceInterface in sourceInterfaces)
                _points.Add(sourceInterface.GUID, new ConnectionPoint(this, sourceInterface));
        }

        // What the CLR's COM layer does when a handler is added to this object's events: the
        // event interface names its provider (ComEventInterfaceAttribute), created over this object.
        public T Events<T>()
        {
            var attribute = typeof(T).GetCustomAttribute<ComEventInterfaceAttribute>();
            return (T)Activator.CreateInstance(attribute.EventProvider, this);
        }

        public ConnectionPoint Point(Type sourceInterface) => _points[sourceInterface.GUID];

        // Raises the event with this DISPID on every sink; ref arguments come back in args.
        public void Raise(Type sourceInterface, int dispId, params object[] args) => Point(sourceInterface).Raise(dispId, args);

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (!_points.TryGetValue(riid, out ConnectionPoint point))
                throw new COMException("No connection point for this interface", CONNECT_E_NOCONNECTION);
            ppCP = point;
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => throw new NotImplementedException();

        public class ConnectionPoint : IConnectionPoint
        {
            readonly IConnectionPointContainer _container;
            readonly Type _sourceInterface;
            readonly Dictionary<int, object> _sinks = new Dictionary<int, object>();
            int _lastCookie;

            internal ConnectionPoint(IConnectionPointContainer container, Type sourceInterface)
            {
                _container = container;
                _sourceInterface = sourceInterface;
            }

            public int Count => _sinks.Count;

            public void Raise(int dispId, object[] args)
            {
                MethodInfo method = _sourceInterface.GetMethods().Single(m => m.GetCustomAttribute<DispIdAttribute>()?.Value == dispId);
                foreach (object sink in _sinks.Values.ToList())
                    method.Invoke(sink, args);
            }

            public void Advise(object pUnkSink, out int pdwCookie)
            {
                if (!_sourceInterface.IsInstanceOfType(pUnkSink))
                    throw new InvalidCastException("The sink does not implement " + _sourceInterface.Name);
                pdwCookie = ++_lastCookie;
                _sinks.Add(pdwCookie, pUnkSink);
            }

            public void Unadvise(int dwCookie)
            {
                if (!_sinks.Remove(dwCookie))
                    throw new COMException("No connection for this cookie", CONNECT_E_NOCONNECTION);
            }

            public void GetConnectionInterface(out Guid pIID) => pIID = _sourceInterface.GUID;

            public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) => ppCPC = _container;

            public void EnumConnections(out IEnumConnections ppEnum) => throw new NotImplementedException();
        }
    }
}
