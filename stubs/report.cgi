#!/usr/bin/python3
# Stand-in for the report server's list page (Report_CGI and Report_CGI2): lists the files of the
# report folder named like this script (report.cgi lists www/report) as "Start<BR>", one name and
# "<BR>" each, "End<BR>", the format Form1.Report_Read parses.
import os
folder = os.path.join(os.getcwd(), os.path.splitext(os.path.basename(__file__))[0])
names = sorted(os.listdir(folder)) if os.path.isdir(folder) else []
print("Content-Type: text/html; charset=utf-8")
print()
print("<HTML><BODY>Start<BR>")
for name in names:
    print(name + "<BR>")
print("End<BR></BODY></HTML>")
