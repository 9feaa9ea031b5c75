#!/usr/bin/env bash
# Runs the sanction-list program (bin/BELREVEX.Sanktionslisten.exe) on a configuration made for
# this machine: list folders below bin/ (Data, Temp, Archive), the download stand-in
# (stubs/Reguvis, localhost:47311, account demo/demo) with its sample list EU installed, an HR
# plugin connection to the HR API stand-in (stubs/HrApi, 127.0.0.1:18080) and a task "Taeglich"
# with that connection as its target. It runs the diagnostics (which find the target unknown:
# only licensed plugins offer targets), then the task (which stops at its licence check: no
# licence is valid here), and removes the configuration again, so that the tests in bin/ find
# none. Needs a build first.
set -eu
cd "$(dirname "$0")/.."
trap 'rm -rf bin/Plugins/BELREVEX.Sanktionslisten.HR.Plugin.xml bin/BELREVEX.Sanktionslisten.Config.xml bin/Tasks/Taeglich.dtsk bin/Tasks/Taeglich.log bin/Data/EU' EXIT
export LANG=de_DE.UTF-8 MONO_IOMAP=all
bash stubs/Reguvis/start.sh
bash stubs/HrApi/start.sh
password=$(csharp -r:bin/BELREVEX.Sanktionslisten.Core.dll \
  -e 'print(BELREVEX.Sanktionslisten.Core.Shared.Encryption.Encrypt("demo"));')
cat > bin/BELREVEX.Sanktionslisten.Config.xml <<EOF
<Configuration>
  <Reguvis>
    <DownloadURL>http://localhost:47311/download</DownloadURL>
    <Username>demo</Username>
    <PasswordEncrypted>$password</PasswordEncrypted>
    <JournalBaseURL>http://localhost:47311/journal</JournalBaseURL>
    <ListTypes>
      <SanctionList><ListId>EU</ListId><DisplayName>EU-Sanktionsliste</DisplayName><FileNamePrefix>eu_</FileNamePrefix><DownloadPath>EU</DownloadPath></SanctionList>
    </ListTypes>
  </Reguvis>
</Configuration>
EOF
hrpassword=$(csharp -r:bin/Belrevex.Essentials.dll \
  -e 'print(Belrevex.Essentials.crypto.StringCrypto.EncryptString("Geheim!42"));')
hr=3f2b8c1e-5d4a-4e6f-9b7c-2a1d0e9f8c7b
cat > bin/Plugins/BELREVEX.Sanktionslisten.HR.Plugin.xml <<EOF
<HRPluginSettings><Connections><Connection><ID>$hr</ID><Active>true</Active><Database>Personal Test</Database>
  <DatabaseKey>HR01</DatabaseKey><Designation>HR-Test</Designation><Index>0</Index><Mandant>Muster GmbH</Mandant>
  <MandantId>1</MandantId><Password>$hrpassword</Password><URL>http://127.0.0.1:18080/</URL><User>hrapi</User>
  <AddNachname>true</AddNachname><AddVorname>true</AddVorname><AddFullname>true</AddFullname>
  <AddAVorname>true</AddAVorname><AddANachname>true</AddANachname><AddAFullname>true</AddAFullname></Connection></Connections></HRPluginSettings>
EOF
mkdir -p bin/Data/EU bin/Tasks
cp stubs/Reguvis/files/EU/eu_0012.xml bin/Data/EU/
cat > bin/Tasks/Taeglich.dtsk <<EOF
<Task>
  <Description>Tägliche Prüfung der HR-Mitarbeiter und -Bewerber</Description>
  <Enabled>True</Enabled>
  <StartDate>01.01.2025 06:00:00</StartDate>
  <EndDate></EndDate>
  <DownloadNewFilesFirst>True</DownloadNewFilesFirst>
  <Recurrence Type="1"><DayInterval>1</DayInterval></Recurrence>
  <BatchInquiryPluginTarget><PluginName>BELREVEX.Sanktionslisten.HR.Plugin</PluginName><TargetID>$hr</TargetID><Scopes><Employees Enabled="True" /><Applicants Enabled="True" /></Scopes></BatchInquiryPluginTarget>
</Task>
EOF
mono bin/BELREVEX.Sanktionslisten.exe --diagnose
mono bin/BELREVEX.Sanktionslisten.exe --task:Taeglich
