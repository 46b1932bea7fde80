using System;

namespace MsgCompWCFSvc {


[System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
[System.ServiceModel.ServiceContractAttribute(ConfigurationName="Itf")]
public interface Itf {
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/GetSnStr", ReplyAction="http://tempuri.org/Itf/GetSnStrResponse")]
    int GetSnStr(ref string snStr, string pubKeyClient, ref string errMsg);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/GetPubKeys", ReplyAction="http://tempuri.org/Itf/GetPubKeysResponse")]
    int GetPubKeys(string snStr, string pubKeyClient, ref string pubKeySvr, ref string pubKeySvrTme, ref string errMsg);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/SyncEncRequest", ReplyAction="http://tempuri.org/Itf/SyncEncRequestResponse")]
    int SyncEncRequest(string typStr, ref string xmlStr, long procNo, ref long retCode, ref string pubKeySvrtme, ref string errMsg, ref string snStr, string pubKeySvr);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/SyncRequest", ReplyAction="http://tempuri.org/Itf/SyncRequestResponse")]
    int SyncRequest(string typStr, ref string xmlStr, long procNo, ref long retCode, ref string errMsg, ref string snStr);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/SetDownMsg", ReplyAction="http://tempuri.org/Itf/SetDownMsgResponse")]
    bool SetDownMsg(ref string errMsg, string pw, string downMsg);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/InitSvrLst", ReplyAction="http://tempuri.org/Itf/InitSvrLstResponse")]
    bool InitSvrLst(ref string errMsg, string pw);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/SetSvrObjStat", ReplyAction="http://tempuri.org/Itf/SetSvrObjStatResponse")]
    bool SetSvrObjStat(ref string errMsg, string pw, string ipAdr, int stat);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/SetLogs", ReplyAction="http://tempuri.org/Itf/SetLogsResponse")]
    bool SetLogs(ref string errMsg, string pw, bool mainLog, bool inOutLog);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/GetDownLst", ReplyAction="http://tempuri.org/Itf/GetDownLstResponse")]
    [System.ServiceModel.ServiceKnownTypeAttribute(typeof(object[]))]
    object[] GetDownLst(ref string errMsg);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/SetProcNoStat", ReplyAction="http://tempuri.org/Itf/SetProcNoStatResponse")]
    bool SetProcNoStat(ref string errMsg, string pw, long procNo, int stat);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/GetDownProcNoLst", ReplyAction="http://tempuri.org/Itf/GetDownProcNoLstResponse")]
    [System.ServiceModel.ServiceKnownTypeAttribute(typeof(object[]))]
    object[] GetDownProcNoLst(ref string errMsg);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/SymmSyncEncRequest", ReplyAction="http://tempuri.org/Itf/SymmSyncEncRequestResponse")]
    int SymmSyncEncRequest(string typstr, ref string xmlStr, long procNo, ref long retCode, ref string errMsg, ref string snStr);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Itf/SymmSyncEncLogin", ReplyAction="http://tempuri.org/Itf/SymmSyncEncLoginResponse")]
    int SymmSyncEncLogin(string typstr, string pubKeyClient, ref string xmlStr, long procNo, ref long retCode, ref string errMsg, ref string snStr, ref string symmKey);
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
[System.Diagnostics.DebuggerStepThroughAttribute()]
public class ItfClient : System.ServiceModel.ClientBase<Itf>, Itf {
    
    public ItfClient() {
    }
    
    public ItfClient(string endpointConfigurationName) : 
            base(endpointConfigurationName) {
    }
    
    public ItfClient(string endpointConfigurationName, string remoteAddress) : 
            base(endpointConfigurationName, remoteAddress) {
    }
    
    public ItfClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
            base(endpointConfigurationName, remoteAddress) {
    }
    
    public ItfClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
            base(binding, remoteAddress) {
    }
    
    public int GetSnStr(ref string snStr, string pubKeyClient, ref string errMsg) {
        return base.Channel.GetSnStr(ref snStr, pubKeyClient, ref errMsg);
    }
    
    public int GetPubKeys(string snStr, string pubKeyClient, ref string pubKeySvr, ref string pubKeySvrTme, ref string errMsg) {
        return base.Channel.GetPubKeys(snStr, pubKeyClient, ref pubKeySvr, ref pubKeySvrTme, ref errMsg);
    }
    
    public int SyncEncRequest(string typStr, ref string xmlStr, long procNo, ref long retCode, ref string pubKeySvrtme, ref string errMsg, ref string snStr, string pubKeySvr) {
        return base.Channel.SyncEncRequest(typStr, ref xmlStr, procNo, ref retCode, ref pubKeySvrtme, ref errMsg, ref snStr, pubKeySvr);
    }
    
    public int SyncRequest(string typStr, ref string xmlStr, long procNo, ref long retCode, ref string errMsg, ref string snStr) {
        return base.Channel.SyncRequest(typStr, ref xmlStr, procNo, ref retCode, ref errMsg, ref snStr);
    }
    
    public bool SetDownMsg(ref string errMsg, string pw, string downMsg) {
        return base.Channel.SetDownMsg(ref errMsg, pw, downMsg);
    }
    
    public bool InitSvrLst(ref string errMsg, string pw) {
        return base.Channel.InitSvrLst(ref errMsg, pw);
    }
    
    public bool SetSvrObjStat(ref string errMsg, string pw, string ipAdr, int stat) {
        return base.Channel.SetSvrObjStat(ref errMsg, pw, ipAdr, stat);
    }
    
    public bool SetLogs(ref string errMsg, string pw, bool mainLog, bool inOutLog) {
        return base.Channel.SetLogs(ref errMsg, pw, mainLog, inOutLog);
    }
    
    public object[] GetDownLst(ref string errMsg) {
        return base.Channel.GetDownLst(ref errMsg);
    }
    
    public bool SetProcNoStat(ref string errMsg, string pw, long procNo, int stat) {
        return base.Channel.SetProcNoStat(ref errMsg, pw, procNo, stat);
    }
    
    public object[] GetDownProcNoLst(ref string errMsg) {
        return base.Channel.GetDownProcNoLst(ref errMsg);
    }
    
    public int SymmSyncEncRequest(string typStr, ref string xmlStr, long procNo, ref long retCode, ref string errMsg, ref string snStr) {
        return base.Channel.SymmSyncEncRequest(typStr, ref xmlStr, procNo, ref retCode, ref errMsg, ref snStr);
    }
    
    public int SymmSyncEncLogin(string typstr, string pubKeyClient, ref string xmlStr, long procNo, ref long retCode, ref string errMsg, ref string snStr, ref string symmKey) {
        return base.Channel.SymmSyncEncLogin(typstr, pubKeyClient, ref xmlStr, procNo, ref retCode, ref errMsg, ref snStr, ref symmKey);
    }
}
}
