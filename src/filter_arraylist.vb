''' <summary>
''' Windows' own entries, which the main list leaves out or does not mark. Every name is lower
''' case; the filter_ strings hold each entry in square brackets.
''' </summary>
Public Class filter_arraylist

    ''' <summary>
    ''' Windows' processes (file names without extension) that the process list leaves out.
    ''' </summary>
    Public Shared Function bf00Array() As List(Of String)
        ' A new list is built on every call, so a caller may change it without affecting the next
        ' call. Entries are split only at '|', so "memory compression" stays one entry with its
        ' space. List.Contains compares strings ordinally and case-sensitively, so a name only
        ' matches when it is lower case and has no ".exe": "svchost" matches, while "svchost.exe"
        ' or "SvcHost" does not.
        Return New List(Of String)(Split("system|smss|csrss|wininit|winlogon|services|lsass|lsaiso|lsm|svchost|spoolsv|dwm|conhost|dllhost|taskhost|taskhostw|taskhostex|taskeng|sihost|ctfmon|fontdrvhost|audiodg|wmiprvse|wudfhost|dashost|msdtc|searchindexer|searchprotocolhost|searchfilterhost|searchui|searchapp|runtimebroker|shellexperiencehost|startmenuexperiencehost|applicationframehost|systemsettings|smartscreen|securityhealthservice|securityhealthsystray|msmpeng|nissrv|mpcmdrun|sppsvc|trustedinstaller|tiworker|wuauclt|vssvc|userinit|logonui|consent|rundll32|taskmgr|mmc|registry|memory compression|vmcompute|unsecapp|wlanext|mobsync|dfssvc", "|"))
    End Function

    ''' <summary>
    ''' The five system file names that malware runs under from other folders (list80).
    ''' </summary>
    Public Shared fakeexear As New List(Of String)(New String() {"svchost.exe", "csrss.exe", "dllhost.exe", "spoolsv.exe", "smss.exe"})

    ''' <summary>
    ''' Windows' default shell verbs and context menu handlers, as HKCR path\name.
    ''' </summary>
    Public Shared Function filter_shellarray() As String
        ' One string, not a list. Each entry is a lower-case path under HKCR plus a verb or
        ' handler name, enclosed in brackets. Searching for "[" & path & "]" therefore matches
        ' only a whole entry. For example, "[folder\shell\open]" is found, but it does not match
        ' inside "[folder\shell\opennewprocess]", because the closing bracket differs. The native
        ' and Wow6432Node forms are listed as separate entries, because the match needs the exact
        ' path. "[*\shellex\contextmenuhandlers\ modernsharing]" with its leading space is a
        ' distinct entry from the one without the space.
        Return "[*\shell\opennewprocess][*\shell\opennewwindow]" &
            "[clsid\{20d04fe0-3aea-1069-a2d8-08002b30309d}\shell\find][clsid\{20d04fe0-3aea-1069-a2d8-08002b30309d}\shell\manage]" &
            "[clsid\{645ff040-5081-101b-9f08-00aa002f954e}\shell\empty][wow6432node\clsid\{645ff040-5081-101b-9f08-00aa002f954e}\shell\empty]" &
            "[desktopbackground\shell\display][desktopbackground\shell\personalize][desktopbackground\shell\gadgets]" &
            "[directory\background\shell\cmd][directory\background\shell\powershell][directory\background\shell\wsl]" &
            "[directory\shell\cmd][directory\shell\find][directory\shell\powershell][directory\shell\updateencryptionsettings][directory\shell\wsl]" &
            "[drive\shell\cmd][drive\shell\find][drive\shell\powershell][drive\shell\pintohome][drive\shell\encrypt-bde][drive\shell\encrypt-bde-elev][drive\shell\manage-bde][drive\shell\resume-bde][drive\shell\resume-bde-elev][drive\shell\unlock-bde][drive\shell\change-passphrase][drive\shell\change-pin]" &
            "[folder\shell\explore][folder\shell\open][folder\shell\opennewprocess][folder\shell\opennewtab][folder\shell\opennewwindow][folder\shell\pintohome]" &
            "[*\shellex\contextmenuhandlers\ modernsharing][*\shellex\contextmenuhandlers\modernsharing][*\shellex\contextmenuhandlers\open with][*\shellex\contextmenuhandlers\open with encryptionmenu][*\shellex\contextmenuhandlers\sharing][*\shellex\contextmenuhandlers\epp][*\shellex\contextmenuhandlers\{a2a9545d-a0c2-42b4-9708-a0b2badd77c8}]" &
            "[allfilesystemobjects\shellex\contextmenuhandlers\copyaspathmenu][allfilesystemobjects\shellex\contextmenuhandlers\sendto][allfilesystemobjects\shellex\contextmenuhandlers\{596ab062-b4d2-4215-9f74-e9109b0a8153}]" &
            "[clsid\{645ff040-5081-101b-9f08-00aa002f954e}\shellex\contextmenuhandlers\{bff4a0c8-8b83-4b04-a4f2-6fb6e4d8b3c0}][wow6432node\clsid\{645ff040-5081-101b-9f08-00aa002f954e}\shellex\contextmenuhandlers\{bff4a0c8-8b83-4b04-a4f2-6fb6e4d8b3c0}]" &
            "[directory\shellex\contextmenuhandlers\encryptionmenu][directory\shellex\contextmenuhandlers\epp][directory\shellex\contextmenuhandlers\offline files][directory\shellex\contextmenuhandlers\sharing][directory\shellex\contextmenuhandlers\workfolders][directory\shellex\contextmenuhandlers\{596ab062-b4d2-4215-9f74-e9109b0a8153}]" &
            "[directory\background\shellex\contextmenuhandlers\new][directory\background\shellex\contextmenuhandlers\sharing][directory\background\shellex\contextmenuhandlers\workfolders]" &
            "[drive\shellex\contextmenuhandlers\enhancedstorageshell][drive\shellex\contextmenuhandlers\epp][drive\shellex\contextmenuhandlers\sharing][drive\shellex\contextmenuhandlers\{596ab062-b4d2-4215-9f74-e9109b0a8153}]" &
            "[folder\shellex\contextmenuhandlers\briefcasemenu][folder\shellex\contextmenuhandlers\library location][folder\shellex\contextmenuhandlers\offline files][folder\shellex\contextmenuhandlers\pintostartscreen]"
    End Function

    ''' <summary>
    ''' The ServiceDll file names of Windows' own services.
    ''' </summary>
    Public Shared Function filter_svc_dll() As String
        ' Holds bare, lower-case file names with no folder. A ServiceDll value must therefore be
        ' reduced to its file name and lower-cased before it is wrapped in brackets and searched
        ' for. For example, "[rpcss.dll]" is found in the string, but a full system32 path to the
        ' same file is not.
        Return "[aelupsvc.dll][appinfo.dll][appmgmts.dll][audiosrv.dll][bfe.dll][bthserv.dll][browser.dll][certprop.dll][cryptsvc.dll][dhcpcore.dll][dnsrslvr.dll][dosvc.dll][dps.dll][emdmgmt.dll][fdphost.dll][fdrespub.dll][gpsvc.dll][ikeext.dll][iphlpsvc.dll][ipnathlp.dll][lmhsvc.dll][lsm.dll][mmcss.dll][mpssvc.dll][ncasvc.dll][netman.dll][netprofmsvc.dll][nlasvc.dll][nsisvc.dll][p2psvc.dll][pcasvc.dll][pnrpsvc.dll][profsvc.dll][qwave.dll][rasauto.dll][rasmans.dll][regsvc.dll][rpcss.dll][schedsvc.dll][seclogon.dll][sens.dll][sessenv.dll][shsvcs.dll][srvsvc.dll][sstpsvc.dll][sysmain.dll][tapisrv.dll][termsrv.dll][themeservice.dll][trkwks.dll][umpnpmgr.dll][umrdp.dll][uxsms.dll][w32time.dll][wbiosrvc.dll][wcncsvc.dll][wdi.dll][wecsvc.dll][wercplsupport.dll][wersvc.dll][wiarpc.dll][winhttp.dll][wkssvc.dll][wlansvc.dll][wmisvc.dll][wscsvc.dll][wuaueng.dll]"
    End Function

    ''' <summary>
    ''' The names of Windows' default services.
    ''' </summary>
    Public Shared Function filter_default_svc() As String
        ' Lower-case service key names in brackets, searched for as whole entries. For example, a
        ' plain search for "rpc" would hit "[rpceptmapper]", "[rpclocator]" and "[rpcss]", while
        ' "[rpc]" matches nothing. A service name therefore has to be lower-cased and wrapped in
        ' brackets before the lookup.
        Return "[aelookupsvc][alg][appidsvc][appinfo][appmgmt][appreadiness][appxsvc][audioendpointbuilder][audiosrv][bfe][bits][brokerinfrastructure][browser][bthserv][certpropsvc][clipsvc][comsysapp][cryptsvc][dcomlaunch][defragsvc][dhcp][diagtrack][dnscache][dot3svc][dps][dsmsvc][dosvc][eaphost][efs][eventlog][eventsystem][fax][fdphost][fdrespub][fontcache][gpsvc][hidserv][ikeext][iphlpsvc][keyiso][ktmrm][lanmanserver][lanmanworkstation][lltdsvc][lmhosts][lsm][mmcss][mpssvc][msdtc][msiscsi][msiserver][napagent][netlogon][netman][netprofm][netsetupsvc][nlasvc][nsi][pcasvc][plugplay][policyagent][power][profsvc][qwave][rasauto][rasman][remoteaccess][remoteregistry][rpceptmapper][rpclocator][rpcss][samss][scardsvr][schedule][scpolicysvc][sdrsvc][seclogon][sens][sessionenv][sharedaccess][shellhwdetection][spooler][sppsvc][ssdpsrv][sstpsvc][stisvc][storsvc][sysmain][tabletinputservice][tapisrv][termservice][themes][tiledatamodelsvc][trkwks][trustedinstaller][ui0detect][umrdpservice][upnphost][uxsms][vaultsvc][vds][vss][w32time][wbiosrvc][wcncsvc][wcspluginservice][wdiservicehost][wdisystemhost][webclient][wecsvc][wercplsupport][wersvc][windefend][winhttpautoproxysvc][winmgmt][winrm][wlansvc][wmiapsrv][wmpnetworksvc][wpdbusenum][wscsvc][wsearch][wuauserv][wudfsvc][wwansvc]"
    End Function

End Class
