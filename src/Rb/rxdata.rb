# Reads and writes the notes of the entries in RPG Maker XP's data files for RXDataEditor.vb.
# A note is the instance variable @note on RPG Maker XP's objects; all else is kept as loaded.

# Marshal needs each class of the files defined; their fields stay in instance variables.
module RPG
  %w[Actor Animation Animation::Frame Animation::Timing Armor AudioFile Class Class::Learning
     Enemy Enemy::Action Event Event::Page Event::Page::Condition Event::Page::Graphic EventCommand
     Item Map MapInfo MoveCommand MoveRoute Skill State Tileset Troop Troop::Member Troop::Page
     Troop::Page::Condition Weapon].each do |path|
    *outer, name = path.split('::')
    outer.inject(self) { |owner, part| owner.const_get(part, false) }.const_set(name, ::Class.new)
  end
end

# RPG Maker XP writes these with _dump: their bytes are kept and written back unchanged.
%w[Table Color Tone].each do |name|
  Object.const_set(name, Class.new do
    def initialize(bytes)
      @bytes = bytes
    end

    def _dump(_level)
      @bytes
    end

    def self._load(bytes)
      new(bytes)
    end
  end)
end

class RXData
  def setup(path)
    @path = path
    @data = {}
  end

  # Actors ... Weapons are arrays whose entry 0 is nil, MapInfos a hash from map id to
  # RPG::MapInfo, and MapNNN one RPG::Map.
  def load_file(name)
    @data[name] = File.open(file(name), 'rb') { |f| Marshal.load(f) }
  end

  def get_array_length(name)
    @data[name].length
  end

  def get_data(name, index, field)
    @data[name][index].instance_variable_get("@#{field}")
  end

  def get_map_data(name, field)
    @data[name].instance_variable_get("@#{field}")
  end

  def save_note(name, index, note)
    set_note(@data[name][index], note)
  end

  def save_map_note(name, note)
    set_note(@data[name], note)
  end

  def save_rxdata(name)
    File.open(file(name), 'wb') { |f| Marshal.dump(@data[name], f) }
  end

  def save_map_rxdata
    @data.each_key { |name| save_rxdata(name) if name =~ /\AMap\d{3}\z/ }
  end

  private

  def file(name)
    File.join(@path, "#{name}.rxdata")
  end

  # The form sends a line break as the two escapes \r\n; strings are kept as binary, as
  # RPG Maker XP writes them.
  def set_note(object, note)
    object.instance_variable_set(:@note, note.gsub('\r\n', "\r\n").b)
  end
end
