/*
 * Plain data holders: ServerRequest is one request Itf queues and serializes; ServerResponse is
 * one parsed reply entry.
 */
using System;

namespace ServerRequestManager
{
    public class ServerRequest
    {
        public Int64 id;
        public Int64 procNo;
        public Int64 key;
        public string xml;
    }
    public class ServerResponse
    {
        public Int64 key;
        public string xml;
        public Int64 retId;
    }
}
