#!/usr/bin/env bash
# Runs the sanction-list program (bin/BELREVEX.Sanktionslisten.exe) on a configuration made for
# this machine: list folders below bin/ (Data, Temp, Archive), the download stand-in
# (stubs/Reguvis, localhost:47311, account demo/demo) with its sample list EU installed, and a task
# "Taeglich" with the HR plugin's connection as its target. It runs the diagnostics, then the task
# (which stops at its licence check: no licence is valid here), and removes the configuration
# again, so that the tests in bin/ find none. Needs a build first.
set -eu
cd "$(dirname "$0")/.."
trap 'rm -rf bin/BELREVEX.Sanktionslisten.Config.xml bin/Tasks/Taeglich.dtsk bin/Tasks/Taeglich.log bin/Data/EU' EXIT
export LANG=de_DE.UTF-8 MONO_IOMAP=all
bash stubs/Reguvis/start.sh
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
  <BatchInquiryPluginTarget><PluginName>BELREVEX.Sanktionslisten.HR.Plugin</PluginName><TargetID>HR1</TargetID><Scopes /></BatchInquiryPluginTarget>
</Task>
EOF
mono bin/BELREVEX.Sanktionslisten.exe --diagnose
mono bin/BELREVEX.Sanktionslisten.exe --task:Taeglich
