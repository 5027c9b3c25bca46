' Assembly attributes read by the installer (InstItems: the licence key processor for this module).
<Assembly: StandardKeyProcessor("VisualScribe.lic")>
